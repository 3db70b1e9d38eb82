' Holds one record as string properties only, with no methods, validation or links between fields,
' so callers set and read each value directly. The properties fall into three groups (unprefixed,
' EImza-prefixed and Diger-prefixed), and many names repeat across the groups with only the prefix
' changed.
Namespace Data.Eta.Manage
	Public Class IResultIsl

		''' <summary>
		''' Every property starts as an empty string rather than Nothing, so a new instance can be
		''' read or concatenated without null checks; a property is Nothing only if a caller assigns
		''' Nothing.
		''' </summary>
		Public Property Unvan As String = ""
		Public Property Soyad As String = ""
		Public Property Adi As String = ""
		Public Property TcNo As String = ""
		Public Property TicaretSicilNo As String = ""
		Public Property Yetkili As String = ""
		Public Property SirketTuru As String = ""
		Public Property FaaliyetTuru As String = ""
		Public Property FAKonusu As String = ""
		Public Property MersisNo As String = ""
		Public Property VergiDairesiKodu As String = ""
		Public Property VergiDairesiAdi As String = ""
		Public Property VergiDairesiHesapNo As String = ""
		Public Property IsletmeMerkezi As String = ""
		Public Property BulvarCaddeSokak As String = ""
		Public Property BinaAdi As String = ""
		Public Property BinaNo As String = ""
		Public Property KapiNo As String = ""
		Public Property KasabaKoy As String = ""
		Public Property MahalleSemtIlce As String = ""
		Public Property Sehir As String = ""
		Public Property PostaKodu As String = ""
		Public Property Ulke As String = ""
		Public Property TelefonNo As String = ""
		Public Property FaksNo As String = ""
		Public Property EpostaKodu As String = ""
		Public Property WebAdresi As String = ""
		Public Property KimlikTuru As String = ""
		Public Property EImzaTcNo As String = ""
		Public Property EImzaKimlikTuru As String = ""
		Public Property EImzaVergiHesNo As String = ""

		''' <summary>
		''' From here the EImza group repeats the unprefixed names from BulvarCaddeSokak to
		''' WebAdresi in the same order, then Unvan and Soyad, but its given-name property is
		''' EImzaAd, not EImzaAdi.
		''' </summary>
		Public Property EImzaBulvarCaddeSokak As String = ""
		Public Property EImzaBinaAdi As String = ""
		Public Property EImzaBinaNo As String = ""
		Public Property EImzaKapiNo As String = ""
		Public Property EImzaKasabaKoy As String = ""
		Public Property EImzaMahalleSemtIlce As String = ""
		Public Property EImzaSehir As String = ""
		Public Property EImzaPostaKodu As String = ""
		Public Property EImzaUlke As String = ""
		Public Property EImzaTelefonNo As String = ""
		Public Property EImzaFaksNo As String = ""
		Public Property EImzaEpostaKodu As String = ""
		Public Property EImzaWebAdresi As String = ""
		Public Property EImzaUnvan As String = ""
		Public Property EImzaSoyad As String = ""
		Public Property EImzaAd As String = ""
		''' <summary>
		''' MerkezIsyeriKodu has no prefix, although it sits after the EImza block.
		''' </summary>
		Public Property MerkezIsyeriKodu As String = ""

		''' <summary>
		''' The Diger group covers fewer fields: its counterpart of KasabaKoy is DigerKasaba, and it
		''' has DigerEpostaAdresi where the other groups have EpostaKodu.
		''' </summary>
		Public Property DigerUnvan As String = ""
		Public Property DigerVergiHesapNo As String = ""
		Public Property DigerEpostaAdresi As String = ""
		Public Property DigerBulvarCaddeSokak As String = ""
		Public Property DigerBinaAdi As String = ""
		Public Property DigerBinaNo As String = ""
		Public Property DigerKapiNo As String = ""
		Public Property DigerKasaba As String = ""
		Public Property DigerMahalleSemtIlce As String = ""
		Public Property DigerSehir As String = ""
		Public Property DigerPostaKodu As String = ""
		Public Property DigerUlke As String = ""

	End Class
End Namespace
