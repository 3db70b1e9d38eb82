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
