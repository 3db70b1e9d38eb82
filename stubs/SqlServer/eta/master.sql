-- Stand-in schema for the accounting program's master database: the tables and columns the library uses.
-- Run through the SQL Server stand-in in the master database.
CREATE TABLE BANKTAN (
    BANKNO int,
    BANKADI varchar(100),
    BANKACIKLAMA1 varchar(100),
    BANKACIKLAMA2 varchar(100),
    BANKACIKLAMA3 varchar(100)
)
GO
CREATE TABLE KDVKISIM (
    KDVKISORAN decimal(28,8),
    KDVKISNO int
)
GO
CREATE TABLE MUHBELISLEMTIP (
    MBITBELGETURU varchar(100),
    MBITMODULNO int,
    MBITISLEMTIP int
)
GO
CREATE TABLE MUHBELTURU (
    MUHBELKOD varchar(100),
    MUHBELMODULNO int,
    MUHBELFISTIP int
)
GO
CREATE TABLE MUHGENFISTIP (
    MUHGENFTNO int,
    MUHGENFTTIP int,
    MUHGENFTKAYONC int,
    MUHGENFTOZELFIS int
)
GO
CREATE TABLE SIPGENFISTIP (
    SIPGENFTNO int,
    SIPGENFTTIP varchar(100),
    SIPGENFTACKAPA varchar(100),
    SIPGENFTKOD varchar(100),
    SIPGENFTACIKLAMA varchar(100),
    SIPGENFTKAYONC int
)
GO
CREATE TABLE SIRKET (
    SIRKOD varchar(100),
    SIRDONEM varchar(100),
    SIRKISAADI varchar(100),
    SIRUZUNADI1 varchar(100),
    SIRUZUNADI2 varchar(100),
    SIRYASALADI varchar(100),
    SIRADRES1 varchar(100),
    SIRADRES2 varchar(100),
    SIRADRES3 varchar(100),
    SIRACIKLAMA1 varchar(100),
    SIRACIKLAMA2 varchar(100),
    SIRACIKLAMA3 varchar(100),
    SIROZELKOD1 varchar(100),
    SIROZELKOD2 varchar(100),
    SIROZELKOD3 varchar(100),
    SIRPATH varchar(100),
    SIRDBSERVER varchar(100),
    SIRDBNAME varchar(100),
    SIRDBALIAS varchar(100),
    SIRDBLOCATION varchar(100),
    SIRPROGRAM varchar(100),
    SIRABAGFIRKOD varchar(100),
    SIRDONBASTAR datetime,
    SIRDONSONTAR datetime,
    SIRILKISYERI varchar(100),
    SIRVKNTCKN varchar(100),
    SIRCALFLAG int,
    SIREKCHAR1 varchar(100),
    SIREKCHAR2 varchar(100),
    SIREKINT1 int,
    SIREKINT2 int,
    SIREKDATE1 datetime,
    SIREKDATE2 datetime,
    SIREKDBL1 decimal(28,8),
    SIREKDBL2 decimal(28,8)
)
GO
CREATE TABLE STKGENFISTIP (
    STKGENFTNO int,
    STKGENFTKOD varchar(100),
    STKGENFTACIKLAMA varchar(100),
    STKGENFTKAYONC int,
    STKGENFTOZELFIS int,
    STKGENFTDEPO int,
    STKGENFTIADE int,
    STKGENFTTIP int,
    STKGENFTMUH int
)
GO
CREATE TABLE FATGENFISTIP (
    FATGENFTNO int,
    FATGENFTTIP int,
    FATGENFTKAYONC int,
    FATGENFTSTK int,
    FATGENFTCAR int,
    FATGENFTMUH int,
    FATGENFTBAN int,
    FATGENFTKAS int
)
GO
CREATE TABLE IRSGENFISTIP (
    IRSGENFTNO int,
    IRSGENFTKOD varchar(100),
    IRSGENFTACIKLAMA varchar(100),
    IRSGENFTTIP int,
    IRSGENFTKAYONC int,
    IRSGENFTIADE int,
    IRSGENFTSTK int
)
GO
