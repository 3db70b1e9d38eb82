-- The suite's own tables in the master database.
CREATE TABLE TYETKI (
    YETGRUPID int,
    YETMODUL int,
    YETKONU int,
    YETDEGER int
)
GO
CREATE TABLE TYETKIBAG (
    YETBAGRUPID int,
    YETBAGKISIT int,
    YETBAGSIRKOD varchar(40)
)
GO
CREATE TABLE TKISIT (
    TGRUPKODU varchar(20),
    TMODUL int,
    TKONU int,
    TSORGU varchar(max)
)
GO
CREATE TABLE THANEBOY (
    HANESIRKOD varchar(40),
    HANEMIKTAR varchar(10),
    HANEFIYAT varchar(10),
    HANETUTAR varchar(10),
    HANEDOVFIYAT varchar(10),
    HANEDOVKUR varchar(10),
    HANEDOVTUTAR varchar(10)
)
GO
CREATE TABLE TSTKBIRIMDON (
    STKBRMKOD varchar(20),
    STKBRMDONKOD varchar(20)
)
GO
CREATE TABLE TDOVBIRIMDON (
    DOVBRMKOD varchar(20),
    DOVBRMDONKOD varchar(20)
)
GO
CREATE TABLE TURTGENFISTIP (
    URTGENFTNO int,
    URTGENFTTIP int
)
GO
CREATE TABLE TSABITLERMOBIL (
    SABITSIRKET varchar(100),
    SABITMODUL int,
    SABITKONU int,
    SABITINT int,
    SABITSTR varchar(250),
    SABITDBL decimal(28,8),
    SABITDATE datetime,
    SABITYETGRUPID int,
    SABITUYGULAMA int
)
GO
CREATE TABLE TKULDETAY (
    KULKOD varchar(20),
    KULADI varchar(100),
    KULSIFRE varchar(100),
    KULSEVNO int,
    KULDEPARTMAN varchar(100),
    KULFLAG int,
    KULLISAN varchar(100),
    KULOZELKOD1 varchar(100),
    KULOZELKOD2 varchar(100),
    KULOZELKOD3 varchar(100),
    KULOZELKOD4 varchar(100),
    KULOZELKOD5 varchar(100),
    KULACIKLAMA1 varchar(250),
    KULACIKLAMA2 varchar(250),
    KULACIKLAMA3 varchar(250),
    KULACIKLAMA4 varchar(250),
    KULACIKLAMA5 varchar(250),
    KULGRUPKOD varchar(20),
    KULGECTAR datetime,
    KULFOTO varbinary(max),
    KULMAILADI varchar(100),
    KULMAIL varchar(100),
    KULMAILSIFRE varchar(100),
    KULMAILPORT varchar(10),
    KULMAILHOST varchar(100),
    KULMAILSSL int,
    KULMAILIMZA varchar(max),
    KULBANNER varbinary(max),
    KULYONETICIFLAG int,
    KULYETKIKOD int,
    KULYETKIKODMOBIL int,
    KULKISITKOD varchar(20),
    KULTEMA varchar(100),
    KULADMINFLAG int,
    KULGOREV varchar(100)
)
GO
CREATE TABLE TKULDEPARTMAN (
    DEPADI varchar(100)
)
GO
CREATE TABLE TSIRKETMAIL (
    SIRKETKOD varchar(20),
    SIRKETUNVAN varchar(250),
    SIRKETADRADRES varchar(250),
    SIRKETEPOSTA varchar(100),
    SIRKETTELEFON varchar(50),
    SIRKETADRULKE varchar(100),
    SIRKETADRIL varchar(100),
    SIRKETADRILCE varchar(100),
    SIRKETEPOSTAUNVAN varchar(100),
    SIRKETEPOSTASIFRE varchar(100),
    SIRKETEPOSTAPORT int,
    SIRKETEPOSTAHOST varchar(100),
    SIRKETEPOSTASSL int,
    SIRKETEPOSTAKONU varchar(250),
    SIRKETEPOSTAICERIK varchar(max),
    SIRKETFAXNO varchar(50),
    SIRKETVERDAIRE varchar(100),
    SIRKETVERHESNO varchar(50),
    SIRKETWEBADRES varchar(100)
)
GO
CREATE TABLE TTANBILDIRIM (
    KULKOD varchar(20),
    SIRKETNAME varchar(100),
    MODUL int,
    KONU int
)
GO
