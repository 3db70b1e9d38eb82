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
CREATE TABLE TSABITLER (
    SABITMODUL int,
    SABITKONU int,
    SABITINT int,
    SABITSTR varchar(250),
    SABITDBL decimal(28,8),
    SABITDATE datetime,
    SABITKULKOD varchar(20)
)
GO
CREATE TABLE TSTKHAROZELLIK (
    STKFISID int,
    STKMODUL int,
    STKHAROZSTKKOD varchar(100),
    STKHAROZELLIK varchar(100),
    STKHARDEGER varchar(250),
    STKHARDEGER2 varchar(250),
    STKHARDEGER3 varchar(250),
    STKHARDEGER4 varchar(250),
    STKHARDEGER5 varchar(250)
)
GO
