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
CREATE TABLE TSTKGENEL (
    GENSTKKOD varchar(100),
    GENMODUL int,
    GENKONU int,
    GENINT int,
    GENSTR varchar(250),
    GENDBL decimal(28,8),
    GENDATE datetime
)
GO
CREATE TABLE TMALFIS_KABUL (
    MALFISID int IDENTITY(1,1) PRIMARY KEY,
    MALFISTAR datetime,
    MALFISIRSTAR datetime,
    MALFISIRSNO varchar(100),
    MALFISCARKOD varchar(100),
    MALFISCARUNVAN varchar(250),
    MALFISTSLMEDEN varchar(100),
    MALFISTSLMALAN varchar(100),
    MALFISACIKLAMA1 varchar(250),
    MALFISACIKLAMA2 varchar(250),
    MALFISACIKLAMA3 varchar(250),
    MALFISOZKOD1 varchar(100),
    MALFISOZKOD2 varchar(100),
    MALFISOZKOD3 varchar(100),
    MALFISILKTAR datetime,
    MALFISSONTAR datetime,
    MALFISILKKULKOD varchar(20),
    MALFISSONKULKOD varchar(20)
)
GO
CREATE TABLE TMALHAR_KABUL (
    MALFISID int,
    MALHARTAR datetime,
    MALHARSERINO varchar(100),
    MALHARTAKIPNO varchar(100),
    MALHARSTKKOD varchar(100),
    MALHARSTKCINS varchar(250),
    MALHARDEPOKOD varchar(100),
    MALHARMIKTAR decimal(28,8),
    MALHARMIKTAR2 decimal(28,8),
    MALHARMIKTAR3 decimal(28,8),
    MALHARMIKTAR4 decimal(28,8),
    MALHARMIKTAR5 decimal(28,8),
    MALHARKALMIKTAR decimal(28,8),
    MALHARPASLANMA varchar(100),
    MALHARMARULLANMA varchar(100),
    MALHARDALGALANMA varchar(100),
    MALHARKOROZYON varchar(100),
    MALHARDEFORMASYON varchar(100),
    MALHARAMBALAJDURUMU varchar(100),
    MALHARBOYAKAPLAMA varchar(100)
)
GO
