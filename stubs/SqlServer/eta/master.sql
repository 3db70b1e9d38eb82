-- Stand-in schema for the accounting program's master database (the tables and columns the library
-- uses). Run through the SQL Server stand-in in the master database.
CREATE TABLE KDVKISIM (
    KDVKISNO int,
    KDVKISORAN decimal(28,8)
)
GO
