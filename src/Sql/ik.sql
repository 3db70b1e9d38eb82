-- The suite's own tables in the human-resources database (Islemler.IKName).
CREATE TABLE TIK_PERIZIN (
    PERIZINID int IDENTITY(1,1) PRIMARY KEY,
    PERIZINPERID int,
    PERIZINTAR datetime,
    PERIZINTUR int,
    PERIZINTURTIPI bit,
    PERIZINBASTAR datetime,
    PERIZINBITTAR datetime,
    PERIZINTOPSUREGUN decimal(28,8),
    PERIZINTOPSURESAAT decimal(28,8),
    PERIZINTEL1 varchar(50),
    PERIZINTEL2 varchar(50),
    PERIZINPERGOREV varchar(100),
    PERIZINPERDEP varchar(100),
    PERIZINAMIR varchar(100),
    PERIZINADRES varchar(250),
    PERIZINSEBEP varchar(250),
    PERIZINACIKLAMA varchar(250)
)
GO
CREATE TABLE TIK_ISEALIMADAY (
    ADAYID int IDENTITY(1,1) PRIMARY KEY,
    ADAYTCFLAG int,
    ADAYADI varchar(100),
    ADAYSOYAD varchar(100),
    ADAYTCNO varchar(20),
    ADAYBASVURTAR datetime,
    ADAYCINSIYET varchar(20),
    ADAYDOGTAR datetime,
    ADAYDOGYER varchar(100),
    ADAYMEDENIHAL varchar(50),
    ADAYEHLIYETFLAG int,
    ADAYEHLIYETSINIF varchar(20),
    ADAYBASVURUSEKLI varchar(100),
    ADAYESDURUM varchar(100),
    ADAYESMESLEK varchar(100),
    ADAYCOCUKSAY int,
    ADAYASKERLIKDURUM varchar(100),
    ADAYTECILTAR datetime,
    ADAYSABIKAFLAG int,
    ADAYOZURFLAG int,
    ADAYTELNO varchar(50),
    ADAYTELNO2 varchar(50),
    ADAYEPOSTA varchar(250),
    ADAYEVDURUM varchar(100),
    ADAYADRES varchar(500),
    ADAYUCRETBEKLENTI decimal(28,8),
    ADAYBASVURUDEP int,
    ADAYBASVURUPOZISYON int,
    ADAYVARDIYAFLAG int,
    ADAYMESAIFLAG int,
    ADAYSEYEHATFLAG int,
    ADAYKANGRUBU varchar(20),
    ADAYSIGARAFLAG int,
    ADAYFIZIKENGELFLAG int,
    ADAYGECIRHASTALIK varchar(250),
    ADAYKRONIKFLAG int,
    ADAYGECIRAMELIYAT varchar(250),
    ADAYACIK1 varchar(250),
    ADAYACIK2 varchar(250),
    ADAYACIK3 varchar(250),
    ADAYACIK4 varchar(250),
    ADAYACIK5 varchar(250)
)
GO
CREATE TABLE TIK_ISEALIMSERTIFIKA (
    ADAYID int,
    SRTKURSAD varchar(250),
    SRTVERENFIRMA varchar(250),
    SRTTAR datetime,
    SRTSURE varchar(100),
    SRTAD varchar(250)
)
GO
CREATE TABLE TIK_ISEALIMBAGLANTI (
    ADAYID int,
    BGLTUR varchar(100),
    BGLADRES varchar(250)
)
GO
CREATE TABLE TIK_ISEALIMREFERANS (
    ADAYID int,
    REFADSOYAD varchar(250),
    REFFIRMA varchar(250),
    REFPOZISYON varchar(100),
    REFTELNO varchar(50)
)
GO
CREATE TABLE TIK_ISEALIMTECRUBE (
    ADAYID int,
    TECFIRMA varchar(250),
    TECGOREV varchar(100),
    TECGIRTAR datetime,
    TECCIKTAR datetime,
    TECTOPLAMCALISMA varchar(100),
    TECAYRILISNEDEN varchar(250),
    TECACIK1 varchar(250)
)
GO
CREATE TABLE TIK_ISEALIMHOBI (
    ADAYID int,
    HOBIACIK varchar(250)
)
GO
CREATE TABLE TIK_ISEALIMOGRENIM (
    ADAYID int,
    OGROKUL varchar(250),
    OGROKULBOLUM varchar(250),
    OGRIL varchar(100),
    OGRBASTAR datetime,
    OGRBITTAR datetime,
    OGRNOTORT decimal(28,8)
)
GO
CREATE TABLE TIK_ISEALIMDIL (
    ADAYID int,
    DILAD varchar(100),
    DILOKUMA int,
    DILYAZMA int,
    DILKONUSMA int
)
GO
CREATE TABLE TIK_ISEALIMBECERI (
    ADAYID int,
    BECERITIP int,
    BECERIADI varchar(250),
    BECERIDERECE int,
    BECERIACIK varchar(250)
)
GO
