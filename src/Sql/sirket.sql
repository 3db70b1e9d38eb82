-- The suite's own tables in the company database.
CREATE TABLE TPATH (
    PATHMODUL int,
    PATHKONU int,
    PATH varchar(250)
)
GO
CREATE TABLE TBILDIRIMAKT (
    ID int IDENTITY(1,1),
    BILDIRIMID int,
    KULKOD varchar(20),
    OKUNDU int,
    OKUNMATARIHI datetime
)
GO
