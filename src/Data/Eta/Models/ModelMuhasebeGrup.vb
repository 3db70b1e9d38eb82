' Holds plain data classes for accounting records, all nested inside ModelMuhasebeGrup, with no
' methods or logic of their own. A MUHFIS header carries its MUHHAR lines in MUHHARLIST.
' MUHFISIPTAL repeats every header member as a public field without the line list. MUHHESAP,
' MUHFISTIP and MUHDSENVANTER stand alone. Every member starts at an empty string, zero or the
' 01.01.1900 date, so an object that is never filled still has no Nothing strings, except for
' MUHHARLIST.
Namespace Data.Eta.Models
    ''' <summary>
    ''' Acts only as a container: the nested classes are reached as ModelMuhasebeGrup.MUHFIS and so
    ''' on, and the outer class has no members of its own.
    ''' </summary>
    Public Class ModelMuhasebeGrup
        Public Class MUHHESAP ''muhasebe hesap plantanımları
            ''' <summary>
            ''' Each String starts as "" rather than Nothing, so callers can concatenate or compare
            ''' it without a null check before it is filled.
            ''' </summary>
            Public Property MUHKOD() As String = ""
            Public Property MUHADI1() As String = ""
            Public Property MUHADI2() As String = ""
            Public Property MUHADI3() As String = ""
            Public Property MUHMASMER() As String = ""
            Public Property MUHOZKOD1() As String = ""
            Public Property MUHOZKOD2() As String = ""
            Public Property MUHOZKOD3() As String = ""
            Public Property MUHOZKOD4() As String = ""
            Public Property MUHOZKOD5() As String = ""
            ''' <summary>
            ''' The MUHDOVKOD/MUHDOVTUR members come as five numbered pairs, 1 to 5, and a caller
            ''' that loops over them must pair them by number.
            ''' </summary>
            Public Property MUHDOVKOD1() As String = ""
            Public Property MUHDOVTUR1() As String = ""
            Public Property MUHDOVKOD2() As String = ""
            Public Property MUHDOVTUR2() As String = ""
            Public Property MUHDOVKOD3() As String = ""
            Public Property MUHDOVTUR3() As String = ""
            Public Property MUHDOVKOD4() As String = ""
            Public Property MUHDOVTUR4() As String = ""
            Public Property MUHDOVKOD5() As String = ""
            Public Property MUHDOVTUR5() As String = ""
            Public Property MUHMIKKOD() As String = ""
            Public Property MUHACIK1() As String = ""
            Public Property MUHACIK2() As String = ""
            Public Property MUHACIK3() As String = ""
            Public Property MUHACIK4() As String = ""
            Public Property MUHACIK5() As String = ""
            ''' <summary>
            ''' These Integer members hold plain numbers with no enum behind them, so any range they
            ''' keep is set by the code that fills them.
            ''' </summary>
            Public Property MUHHESTIP() As Integer = 0
            Public Property MUHKASFLAG() As Integer = 0
            Public Property MUHGIDFLAG() As Integer = 0
            Public Property MUHGELFLAG() As Integer = 0
            Public Property MUHOZLFLAG() As Integer = 0
            Public Property MUHCALFLAG() As Integer = 0
            Public Property MUHKAYPROG() As Integer = 0
            Public Property MUHKAYKOD() As String = ""
            Public Property MUHSEVNO() As Integer = 0
            Public Property MUHKDVKOD() As String = ""
            ''' <summary>
            ''' The literal 0.0 is a Double and is widened to Decimal zero at construction, so the
            ''' rate starts at exactly 0.
            ''' </summary>
            Public Property MUHKDVORAN() As Decimal = 0.0
            Public Property MUHKDVDAHIL() As Integer = 0
            Public Property MUHKDVACIKLAMA() As String = ""
            Public Property MUHKDVACKKOPYA() As Integer = 0
            Public Property MUHKDVDOVKOPYA() As Integer = 0
            Public Property MUHKDVDIGKOPYA() As Integer = 0
            Public Property MUHKAPKOD() As String = ""
            Public Property MUHKAPACIKLAMA() As String = ""
            Public Property MUHKAPACKKOPYA() As Integer = 0
            Public Property MUHKAPDOVKOPYA() As Integer = 0
            Public Property MUHKAPDIGKOPYA() As Integer = 0
            Public Property MUHONCKOD() As String = ""
            Public Property MUHUNVANI() As String = ""
            Public Property MUHTCKIMLIKNO() As String = ""
            Public Property MUHVERGIDAIRE() As String = ""
            Public Property MUHVERGIKIMLIKNO() As String = ""
            Public Property MUHULKEKODU() As String = ""
            Public Property MUHADRES1() As String = ""
            Public Property MUHADRES2() As String = ""
            Public Property MUHTELEFON() As String = ""
            Public Property MUHEPOSTA() As String = ""
            Public Property MUHBRCBELTUR() As String = ""
            Public Property MUHALCBELTUR() As String = ""
            Public Property MUHEKCHAR1() As String = ""
            Public Property MUHEKCHAR2() As String = ""
            ''' <summary>
            ''' The numbered MUHEK members come in matching pairs of String, Integer and Decimal
            ''' slots, each with a 1 and a 2 variant.
            ''' </summary>
            Public Property MUHEKINT1() As Integer = 0
            Public Property MUHEKINT2() As Integer = 0
            Public Property MUHEKTUT1() As Decimal = 0.0
            Public Property MUHEKTUT2() As Decimal = 0.0
            Public Property MUHEKORAN1() As Decimal = 0.0
            Public Property MUHEKORAN2() As Decimal = 0.0
            Public Property MUHTEVKOD() As String = ""
        End Class
        ''' <summary>
        ''' One MUHHAR instance stands for one line of a MUHFIS; the header that owns it holds it in
        ''' MUHHARLIST.
        ''' </summary>
        Public Class MUHHAR ''muhasebe fiş hareketleri için 
            ''' <summary>
            ''' DateTime and Date are the same .NET type in VB. The string default is converted to
            ''' Date when the object is built, which compiles only with Option Strict Off. Day and
            ''' month are both 01, so either day-first or month-first parsing gives 1 January 1900.
            ''' </summary>
            Public Property MUHHARTAR() As DateTime = "01.01.1900"
            Public Property MUHHARREFNO() As Integer = 0
            Public Property MUHHARSIRANO() As Integer = 0
            Public Property MUHHARMUHKOD() As String = ""
            Public Property MUHHARACIKLAMA() As String = ""
            ''' <summary>
            ''' This enum member has no initializer, so a new line starts at the Gcflag value whose
            ''' number is zero, and a caller that never sets it gets that value.
            ''' </summary>
            Public Property MUHHARBATIPI() As Enums.Eta.Gcflag
            Public Property MUHHARTUTAR() As Decimal = 0
            Public Property MUHHARDOVKOD() As String = ""
            Public Property MUHHARDOVTUR() As String = ""
            Public Property MUHHARDOVTUTAR() As Decimal = 0
            Public Property MUHHARMASMER() As String = ""
            Public Property MUHHAREVRAKNO() As String = ""
            Public Property MUHHAROZELKOD() As String = ""
            Public Property MUHHARACIKLAMA1() As String = ""
            Public Property MUHHARACIKLAMA2() As String = ""
            Public Property MUHHARACIKLAMA3() As String = ""
            Public Property MUHHARMIKTUT() As Decimal = 0
            Public Property MUHHARNO() As String = ""
            Public Property MUHHARCINSI() As Integer = 0
            Public Property MUHHARYEVNO() As Integer = 0
            Public Property MUHHARKAYITONC() As Integer = 0
            Public Property MUHHAROZELFLAG() As Integer = 0
            ''' <summary>
            ''' Like MUHHARBATIPI, this starts at the Moduller value zero. The header's MUHFISKAYNAK
            ''' uses the same enum type, so a line's value can be copied to it without a cast.
            ''' </summary>
            Public Property MUHHARKAYNAK() As Enums.Moduller
            Public Property MUHHARMATATEFLAG() As Integer = 0
            Public Property MUHHAREKCHAR1() As String = ""
            Public Property MUHHAREKCHAR2() As String = ""
            Public Property MUHHAREKINT1() As Integer = 0
            Public Property MUHHAREKINT2() As Integer = 0
            Public Property MUHHAREKDATE1() As Date = "01.01.1900"
            Public Property MUHHAREKDATE2() As Date = "01.01.1900"
            Public Property MUHHAREKTUT1() As Decimal = 0
            Public Property MUHHAREKTUT2() As Decimal = 0
            Public Property MUHHAREKMIK1() As Decimal = 0
            Public Property MUHHAREKMIK2() As Decimal = 0
            Public Property MUHHAREKDOVTUT1() As Decimal = 0
            Public Property MUHHAREKDOVTUT2() As Decimal = 0
            Public Property MUHHAREKORAN1() As Decimal = 0
            Public Property MUHHAREKORAN2() As Decimal = 0
            ''' <summary>
            ''' This is a Decimal that starts at 0, so code that divides by it before it is set
            ''' would raise a DivideByZeroException.
            ''' </summary>
            Public Property MUHHARDOVKUR() As Decimal = 0
            Public Property MUHHAREVRAKTAR() As Date = "01.01.1900"
            Public Property MUHHARTFRSFLAG() As Integer = 0
            ''' <summary>
            ''' The name ends in the non-ASCII letter İ, so any lookup by exact string, such as
            ''' reflection's GetProperty or a column-name match, must use that same character and
            ''' not a plain I.
            ''' </summary>
            Public Property MUHHARVADESİ() As Date = "01.01.1900"
            Public Property MUHHARVADEORAN() As Decimal = 0
            Public Property MUHHARVADETUTAR() As Decimal = 0
            Public Property MUHHARBELTUR() As String = ""
        End Class
        ''' <summary>
        ''' Unlike MUHHESAP, MUHHAR and MUHFIS, this class uses public fields instead of properties.
        ''' Reflection that lists members with GetProperties therefore finds none here.
        ''' </summary>
        Public Class MUHFISTIP ''muhaabe fiş tipleri 
            Public MUHFTMODUL As Integer = 0
            Public MUHFTNO As Integer = 0
            Public MUHFTKOD As String = ""
            Public MUHFTACIKLAMA As String = ""
            Public MUHFTONAY As Integer = 0
            Public MUHFTEVRAKNO As Integer = 0
            Public MUHFTDIZDOS As String = ""
            Public MUHFTISLGUN As Integer = 0
        End Class
        ''' <summary>
        ''' The 50 fields match MUHFIS member for member, in the same order and with the same names.
        ''' They differ in two ways: MUHFISKAYNAK here is a plain Integer, and there is no
        ''' MUHHARLIST. Values can be copied across by name, but that one member needs a conversion.
        ''' </summary>
        Public Class MUHFISIPTAL ''muhasebe fişi için  ve hareketi için tablolarda opr güncelleme velnizlemele yaparken kullanılır
            Public MUHFISTAR As Date = "01.01.1900"
            Public MUHFISNO As String = ""
            Public MUHFISCINSI As Integer = 0
            Public MUHFISYEVNO As Integer = 0
            Public MUHFISREFNO As Integer = 0
            Public MUHFISKAYITONC As Integer = 0
            Public MUHFISBORCTOP As Decimal = 0
            Public MUHFISALACAKTOP As Decimal = 0
            Public MUHFISDOVBORCTOP As Decimal = 0
            Public MUHFISDOVALACAKTOP As Decimal = 0
            Public MUHFISMASMER As String = ""
            Public MUHFISOZELKOD1 As String = ""
            Public MUHFISOZELKOD2 As String = ""
            Public MUHFISOZELKOD3 As String = ""
            Public MUHFISOZELFLAG As Integer = 0
            ''' <summary>
            ''' This is an Integer, while MUHFIS.MUHFISKAYNAK is Enums.Moduller. Copying between
            ''' them needs CType or CInt, which Option Strict Off would otherwise apply silently.
            ''' </summary>
            Public MUHFISKAYNAK As Integer = 0
            Public MUHFISBASFLAG As Integer = 0
            Public MUHFISMATATEFLAG As Integer = 0
            Public MUHFISHAZKOD As String = ""
            ''' <summary>
            ''' All four date fields share the 01.01.1900 default with the other classes, so a
            ''' caller can compare against that date to tell an unset date from a real one.
            ''' </summary>
            Public MUHFISHAZTAR As Date = "01.01.1900"
            Public MUHFISHAZNOT As String = ""
            Public MUHFISKONTKOD As String = ""
            Public MUHFISKONTTAR As Date = "01.01.1900"
            Public MUHFISKONTNOT As String = ""
            Public MUHFISONAYKOD As String = ""
            Public MUHFISONAYTAR As Date = "01.01.1900"
            Public MUHFISONAYNOT As String = ""
            Public MUHFISSEVNO As Integer = 0
            Public MUHFISISYKOD As String = ""
            Public MUHFISDOVTAR As Date = "01.01.1900"
            Public MUHFISDOVKOD As String = ""
            Public MUHFISDOVTUR As String = ""
            Public MUHFISDOVKUR As Decimal = 0
            Public MUHFISKASDOVTOP As Decimal = 0
            Public MUHFISTRNTAR As Date = "01.01.1900"
            Public MUHFISTRNREFNO As Integer = 0
            Public MUHFISTRNTIPI As Integer = 0
            Public MUHFISTFRSFLAG As Integer = 0
            Public MUHFISBELTUR As String = ""
            Public MUHFISEKCHAR1 As String = ""
            Public MUHFISEKCHAR2 As String = ""
            Public MUHFISEKINT1 As Integer = 0
            Public MUHFISEKINT2 As Integer = 0
            Public MUHFISEKTUT1 As Decimal = 0
            Public MUHFISEKTUT2 As Decimal = 0
            Public MUHFISEDURUM As Integer = 0
            Public MUHFISSAAT As String = ""
            Public MUHFISEKCHAR3 As String = ""
            Public MUHFISEKCHAR4 As String = ""
            Public MUHFISEKCHAR5 As String = ""
        End Class
        ''' <summary>
        ''' The header is filled field by field like the other models, and MUHHARLIST links it to
        ''' its MUHHAR lines.
        ''' </summary>
        Public Class MUHFIS ''muhasebe fişi
            Public Property MUHFISTAR() As Date = "01.01.1900"
            Public Property MUHFISNO() As String = ""
            Public Property MUHFISCINSI() As Integer = 0
            Public Property MUHFISYEVNO() As Integer = 0
            Public Property MUHFISREFNO() As Integer = 0
            Public Property MUHFISKAYITONC() As Integer = 0
            ''' <summary>
            ''' These totals are stored values only. Nothing in these classes sums MUHHARLIST into
            ''' them, so they hold whatever the caller assigns, even if the lines add up
            ''' differently.
            ''' </summary>
            Public Property MUHFISBORCTOP() As Decimal = 0
            Public Property MUHFISALACAKTOP() As Decimal = 0
            Public Property MUHFISDOVBORCTOP() As Decimal = 0
            Public Property MUHFISDOVALACAKTOP() As Decimal = 0
            Public Property MUHFISMASMER() As String = ""
            Public Property MUHFISOZELKOD1() As String = ""
            Public Property MUHFISOZELKOD2() As String = ""
            Public Property MUHFISOZELKOD3() As String = ""
            Public Property MUHFISOZELFLAG() As Integer = 0
            ''' <summary>
            ''' The = 0 initializer sets the enum to its zero value, which is the same result as
            ''' leaving it out, as MUHHAR.MUHHARKAYNAK does.
            ''' </summary>
            Public Property MUHFISKAYNAK() As Enums.Moduller = 0
            Public Property MUHFISBASFLAG() As Integer = 0
            Public Property MUHFISMATATEFLAG() As Integer = 0
            Public Property MUHFISHAZKOD() As String = ""
            Public Property MUHFISHAZTAR() As Date = "01.01.1900"
            Public Property MUHFISHAZNOT() As String = ""
            Public Property MUHFISKONTKOD() As String = ""
            Public Property MUHFISKONTTAR() As Date = "01.01.1900"
            Public Property MUHFISKONTNOT() As String = ""
            Public Property MUHFISONAYKOD() As String = ""
            Public Property MUHFISONAYTAR() As Date = "01.01.1900"
            Public Property MUHFISONAYNOT() As String = ""
            Public Property MUHFISSEVNO() As Integer = 0
            Public Property MUHFISISYKOD() As String = ""
            Public Property MUHFISDOVTAR() As Date = "01.01.1900"
            Public Property MUHFISDOVKOD() As String = ""
            Public Property MUHFISDOVTUR() As String = ""
            ''' <summary>
            ''' This Decimal starts at 0 like every other amount here, so a header that never has it
            ''' set carries a zero value rather than an unset one.
            ''' </summary>
            Public Property MUHFISDOVKUR() As Decimal = 0
            Public Property MUHFISKASDOVTOP() As Decimal = 0
            Public Property MUHFISTRNTAR() As Date = "01.01.1900"
            Public Property MUHFISTRNREFNO() As Integer = 0
            Public Property MUHFISTRNTIPI() As Integer = 0
            Public Property MUHFISTFRSFLAG() As Integer = 0
            Public Property MUHFISBELTUR() As String = ""
            Public Property MUHFISEKCHAR1() As String = ""
            Public Property MUHFISEKCHAR2() As String = ""
            Public Property MUHFISEKINT1() As Integer = 0
            Public Property MUHFISEKINT2() As Integer = 0
            Public Property MUHFISEKTUT1() As Decimal = 0
            Public Property MUHFISEKTUT2() As Decimal = 0
            Public Property MUHFISEDURUM() As Integer = 0
            Public Property MUHFISSAAT() As String = ""
            Public Property MUHFISEKCHAR3() As String = ""
            Public Property MUHFISEKCHAR4() As String = ""
            Public Property MUHFISEKCHAR5() As String = ""
            ''' <summary>
            ''' This is the only member in the file with no initializer, so it is Nothing on a new
            ''' MUHFIS. A caller must assign a new List(Of MUHHAR) before calling Add, or a
            ''' NullReferenceException follows.
            ''' </summary>
            Public Property MUHHARLIST() As List(Of MUHHAR)
        End Class
        ''' <summary>
        ''' These are fields like in MUHFISTIP, so property-based reflection or binding will not see
        ''' them.
        ''' </summary>
        Public Class MUHDSENVANTER ''ekstre  script nevantere tablosuna entegre etmek için kullanılır
            ''' <summary>
            ''' MUHDSEGRIDNO and MUHDSESIRANO are separate Integers that both start at 0. Rows that
            ''' are never numbered all share the key 0/0, so a caller cannot tell them apart by
            ''' these two fields.
            ''' </summary>
            Public MUHDSEGRIDNO As Integer = 0
            Public MUHDSESIRANO As Integer = 0
            Public MUHDSECINSI As String = ""
            Public MUHDSEISKOD As String = ""
            Public MUHDSEMIKTAR As Decimal = 0
            Public MUHDSEFIYAT As Decimal = 0
            ''' <summary>
            ''' The tutar field is stored on its own, and nothing here computes it from MUHDSEMIKTAR
            ''' and MUHDSEFIYAT. A row with miktar 3 and fiyat 10 keeps tutar at 0 until the caller
            ''' sets it.
            ''' </summary>
            Public MUHDSETUTAR As Decimal = 0
        End Class
    End Class

End Namespace
