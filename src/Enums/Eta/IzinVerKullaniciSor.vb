' Three-way permission choice numbered 0 to 2, with IzinVerme as the zero default.
Imports System.ComponentModel

Namespace Enums.Eta

	Public Enum IzinVerKullaniciSor
		<Description("0- İzin Verme")> IzinVerme = 0
		<Description("1- İzin Ver")> IzinVer = 1
		<Description("2- Kullanıcıya Sor")> KullaniciyaSor = 2
	End Enum

End Namespace
