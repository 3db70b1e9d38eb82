-- Stand-in schema for the accounting program's company database (the tables and columns the library
-- uses; the program itself can't be had here). Run through the SQL Server stand-in in the company database.
CREATE TABLE HARREFNO (
    HARREFMODUL int,
    HARREFKONU int,
    HARREFDEGER int
)
GO
CREATE TABLE EVRAKNO (
    EVRNOMODUL int,
    EVRSIRANO int,
    EVRONTAKI varchar(40),
    EVRNO int,
    EVRHANEBOY int
)
GO
CREATE TABLE LOCKTABLE (
    LOCKMODUL int,
    LOCKDEGER int
)
GO
CREATE TABLE SIRKETLOG (
    SIRLOGMODUL int,
    SIRLOGKYTTIPI int,
    SIRLOGKONU int,
    SIRLOGKYTKODU varchar(100),
    SIRLOGKYTREFNO int,
    SIRLOGILKKULKOD varchar(20),
    SIRLOGSONKULKOD varchar(20),
    SIRLOGILKTAR datetime,
    SIRLOGSONTAR datetime
)
GO
CREATE TABLE RESIMLER (
    RESIMMODUL int,
    RESIMKONU int,
    RESIMTIP int,
    RESIMKOD varchar(100),
    RESIMITEMNO int,
    RESIMDETAY varbinary(max)
)
GO
CREATE TABLE BASLIKTANIM (
    BASTANMODUL int,
    BASTANKONU int,
    BASTANKULKOD varchar(20),
    BASTANITEMNO int,
    BASTANSTR varchar(100),
    BASTANINT int
)
GO
CREATE TABLE STKFIS (
    STKFISTAR datetime,
    STKFISREFNO int,
    STKFISTIPI int,
    STKFISGCFLAG int,
    STKFISKAYONC int,
    STKFISDEPO varchar(100),
    STKFISOZELFIS int,
    STKFISIADE int,
    STKFISKAYNAK int,
    STKFISCARKOD varchar(100),
    STKFISREFNO2 varchar(100),
    STKFISANADEPO varchar(100),
    STKFISKARDEPO varchar(100),
    STKFISOZKOD1 varchar(100),
    STKFISOZKOD2 varchar(100),
    STKFISOZKOD3 varchar(100),
    STKFISACIKLAMA1 varchar(100),
    STKFISACIKLAMA2 varchar(100),
    STKFISACIKLAMA3 varchar(100),
    STKFISEVRAKNO1 varchar(100),
    STKFISEVRAKNO2 varchar(100),
    STKFISEVRAKNO3 varchar(100),
    STKFISDOVTAR datetime,
    STKFISPARTIKOD varchar(100),
    STKFISMASMER varchar(100),
    STKFISTOPBTUT decimal(28,8),
    STKFISTOPISK decimal(28,8),
    STKFISTOPNTUT decimal(28,8),
    STKFISTOPKDV decimal(28,8),
    STKFISTOPKTUT decimal(28,8),
    STKFISSEVNO int,
    STKFISISYKOD varchar(100),
    STKFISOTVFLAG int,
    STKFISTOPOTV decimal(28,8),
    STKFISTOPOTUT decimal(28,8),
    STKFISDOVKOD varchar(100),
    STKFISDOVTUR varchar(100),
    STKFISDOVKUR decimal(28,8),
    STKFISDOVTOP decimal(28,8),
    STKFISTRNTAR datetime,
    STKFISTRNREFNO int,
    STKFISTRNTIPI int,
    STKFISDISTIP int,
    STKFISDISKOD varchar(100),
    STKFISMUHREFNO int
)
GO
