' Plain data holders: a header class that carries a list of row objects, a row class, and a third
' class with its own date, status and reference fields. Each constructor sets every property
' except the header's list to zero, an empty string or a placeholder date of 1 January 1900. As a
' result, a fresh object never holds Nothing in its string fields. No class has behaviour of its
' own; callers fill and read the properties.
Namespace Data.PrileZo.Models
Public Class ModelRota
    Public Class TROTAFIS
        Public Sub New()
            ID = 0
            ' The string literal is turned into a Date at run time using the current culture's
            ' parsing, which relies on implicit conversion (Option Strict Off); day and month are
            ' both 01, so either order gives 1 January 1900.
            ROTATAR = "01.01.1900"
            ROTAADI = ""
            ROTATIPI = 0
            ROTACALFLAG = 0
            ROTATOPMESAFE = 0
            ROTATOPSURE = ""
            ROTASURUCUKOD = ""
            ROTAPLAKA = ""
            ROTAARACBASKM = ""
            ROTAARACBITKM = ""
            ROTAOZKOD1 = ""
            ROTAOZKOD2 = ""
            ROTAOZKOD3 = ""
            ROTAACIK1 = ""
            ROTAACIK2 = ""
            ROTAACIK3 = ""
            ROTAURL = ""
            ROTAIPTALFLAG = 0
            ROTAEKLEYEN = ""
            ' Both audit dates start at the same placeholder as ROTATAR, so an unset date compares
            ' equal to it.
            ROTAEKLEMETAR = "01.01.1900"
            ROTAGUNCELLEYEN = ""
            ROTAGUNCELLEMETAR = "01.01.1900"
        End Sub
        Public Property ID As Integer
        Public Property ROTATAR() As Date
        Public Property ROTAADI As String
        Public Property ROTATIPI As Integer
        Public Property ROTACALFLAG As Integer
        Public Property ROTATOPMESAFE() As Decimal
        Public Property ROTATOPSURE As String
        Public Property ROTASURUCUKOD As String
        Public Property ROTAPLAKA As String
        Public Property ROTAARACBASKM As String
        Public Property ROTAARACBITKM As String
        Public Property ROTAOZKOD1 As String
        Public Property ROTAOZKOD2 As String
        Public Property ROTAOZKOD3 As String
        Public Property ROTAACIK1 As String
        Public Property ROTAACIK2 As String
        Public Property ROTAACIK3 As String
        Public Property ROTAURL As String
        Public Property ROTAIPTALFLAG As Integer
        Public Property ROTAEKLEYEN As String
        Public Property ROTAEKLEMETAR() As Date
        Public Property ROTAGUNCELLEYEN As String
        Public Property ROTAGUNCELLEMETAR() As Date
        ''' <summary>
        ''' Not assigned by the constructor, so it is Nothing on a new object; code that adds rows
        ''' must first assign a list.
        ''' </summary>
        Public Property ROTAHAREKET As List(Of TROTAHAR)
    End Class

    ''' <summary>
    ''' Row objects; nothing here sets ROTAFISID or ROTASIRANO from a parent, so any parent value or
    ''' ordering comes from the code that fills them.
    ''' </summary>
    Public Class TROTAHAR
        Public Sub New()
            ID = 0
            ROTAFISID = 0
            ROTASIRANO = 0
            ROTACARKOD = ""
            ROTACARUNVAN = ""
            ROTAENLEMBOYLAM = ""
            ROTADURUM = 0
            ROTATAKIPNO = ""
            ROTAKAYNAK = 0
            ROTAKAYNAKREFNO = 0
        End Sub
        Public Property ID As Integer
        Public Property ROTAFISID As Integer
        Public Property ROTASIRANO As Integer
        Public Property ROTACARKOD As String
        Public Property ROTACARUNVAN As String
        Public Property ROTAENLEMBOYLAM As String
        Public Property ROTADURUM As Integer
        Public Property ROTATAKIPNO As String
        Public Property ROTAKAYNAK As Integer
        Public Property ROTAKAYNAKREFNO As Integer
    End Class
    ''' <summary>
    ''' ROTAAKTDURUM is a String here, while TROTAHAR's ROTADURUM is an Integer, so the two need a
    ''' conversion before they can be compared.
    ''' </summary>
    Public Class TROTAAKT
        Public Sub New()
            ID = 0
            ' Same culture-dependent string-to-Date conversion as in TROTAFIS.
            ROTAAKTTAR = "01.01.1900"
            ROTATAKIPNO = ""
            ROTAAKTTIPI = 0
            ROTAAKTREFNO = 0
            ROTAAKTDURUM = ""
            ROTAAKTKULKOD = ""
            ROTAAKTACIKLAMA = ""
            ROTAAKTNEDEN = ""
        End Sub
        Public Property ID As Integer
        Public Property ROTAAKTTAR() As Date
        Public Property ROTATAKIPNO As String
        Public Property ROTAAKTTIPI As Integer
        Public Property ROTAAKTREFNO As Integer
        Public Property ROTAAKTDURUM As String
        Public Property ROTAAKTKULKOD As String
        Public Property ROTAAKTACIKLAMA As String
        Public Property ROTAAKTNEDEN As String
    End Class
End Class
End Namespace
