Namespace Data.Eta.Models
    ''' <summary>
    ''' Voucher type settings ("fiş tipi"). For each module, the class without a suffix is the
    ''' company database's XXXFISTIP row of one type number, and the Genel class is the master
    ''' database's XXXGENFISTIP row it points to (XXXGENFTNO = XXXFTNO). Only the members the
    ''' callers read are declared; ManageFisTip fills them by column name, so a column with no
    ''' member is skipped and a missing row leaves every member at its default (0 or "").
    ''' </summary>
    Public Class MdlFisTip

        ''' <summary>BANFISTIP row.</summary>
        Public Class Banka
            Public BANFTNO As Integer = 0
            Public BANFTEVRAKNO As Integer = 0
            Public BANFTCARFTNO As Integer = 0
            Public BANFTKASFTNO As Integer = 0
            Public BANFTMUHFTNO As Integer = 0
        End Class

        ''' <summary>BANGENFISTIP row (master).</summary>
        Public Class BankaGenel
            Public BANGENFTKOD As String = ""
            Public BANGENFTKAYONC As Integer = 0
            Public BANGENFTOZELFIS As Integer = 0
            Public BANGENFTKARSI As Integer = 0
            Public BANGENFTCAR As Integer = 0
            Public BANGENFTKAS As Integer = 0
            Public BANGENFTMUH As Integer = 0
        End Class

        ''' <summary>FATFISTIP row; the members are those of ModelFaturaGrup.FATFISTIP.</summary>
        Public Class Fatura
            Inherits ModelFaturaGrup.FATFISTIP
        End Class

        ''' <summary>FATGENFISTIP row (master).</summary>
        Public Class FaturaGenel
            Public FATGENFTNO As Integer = 0
            Public FATGENFTTIP As Integer = 0
            Public FATGENFTKAYONC As Integer = 0
            Public FATGENFTSTK As Integer = 0
            Public FATGENFTCAR As Integer = 0
            Public FATGENFTMUH As Integer = 0
            Public FATGENFTBAN As Integer = 0
            Public FATGENFTKAS As Integer = 0
        End Class

        ''' <summary>MUHFISTIP row; the members are those of ModelMuhasebeGrup.MUHFISTIP.</summary>
        Public Class Muhasebe
            Inherits ModelMuhasebeGrup.MUHFISTIP
        End Class

        ''' <summary>MUHGENFISTIP row (master).</summary>
        Public Class MuhasebeGenel
            Public MUHGENFTTIP As Integer = 0
            Public MUHGENFTKAYONC As Integer = 0
            Public MUHGENFTOZELFIS As Integer = 0
        End Class

        ''' <summary>CARFISTIP row; the members are those of ModelCariGrup.CARFISTIP.</summary>
        Public Class Cari
            Inherits ModelCariGrup.CARFISTIP
        End Class

        ''' <summary>CARGENFISTIP row (master).</summary>
        Public Class CariGenel
            Public CARGENFTKAYONC As Integer = 0
            Public CARGENFTOZELFIS As Integer = 0
        End Class

        ''' <summary>KASFISTIP row.</summary>
        Public Class Kasa
            Public KASFTNO As Integer = 0
            Public KASFTEVRAKNO As Integer = 0
            Public KASFTCARFTNO As Integer = 0
            Public KASFTMUHFTNO As Integer = 0
        End Class

        ''' <summary>KASGENFISTIP row (master).</summary>
        Public Class KasaGenel
            Public KASGENFTNO As Integer = 0
            Public KASGENFTTIP As Integer = 0
            Public KASGENFTKAYONC As Integer = 0
            Public KASGENFTOZELFIS As Integer = 0
            Public KASGENFTKARSI As Integer = 0
            Public KASGENFTCAR As Integer = 0
            Public KASGENFTMUH As Integer = 0
        End Class

        ''' <summary>SIPFISTIP row; the 18 members are those of ModelSiparisGrup.SIPFISTIP.</summary>
        Public Class Siparis
            Inherits ModelSiparisGrup.SIPFISTIP
        End Class

        ''' <summary>SIPGENFISTIP row (master).</summary>
        Public Class SiparisGenel
            Public SIPGENFTNO As Integer = 0
            Public SIPGENFTKOD As String = ""
            Public SIPGENFTACIKLAMA As String = ""
            Public SIPGENFTKAYONC As Integer = 0
            Public SIPGENFTTIP As Integer = 0
            Public SIPGENFTACKAPA As Integer = 0
        End Class

        ''' <summary>An order type with its general type, as ManageSiparis.GetFisTipList joins them.</summary>
        Public Class SiparisWithGenel
            Public Siparis As Siparis
            Public SiparisGenel As SiparisGenel
        End Class

        ''' <summary>STKFISTIP row.</summary>
        Public Class Stok
            Public STKFTMODUL As Integer = 0
            Public STKFTNO As Integer = 0
            Public STKFTKOD As String = ""
            Public STKFTACIKLAMA As String = ""
            Public STKFTONAY As Integer = 0
            Public STKFTEVRAKNO As Integer = 0
            Public STKFTDIZDOS As String = ""
            ''' <summary>A String, as every other FIYTIP member of the models.</summary>
            Public STKFTFIYTIP As String = ""
            Public STKFTMAXSATIR As Integer = 0
            Public STKFTOTVFLAG As Integer = 0
            Public STKFTMUHFTNO As Integer = 0
            Public STKFTMUHGRUP As String = ""
        End Class

        ''' <summary>STKGENFISTIP row (master).</summary>
        Public Class StokGenel
            Public STKGENFTNO As Integer = 0
            Public STKGENFTKOD As String = ""
            Public STKGENFTACIKLAMA As String = ""
            Public STKGENFTKAYONC As Integer = 0
            Public STKGENFTOZELFIS As Integer = 0
            Public STKGENFTDEPO As Integer = 0
            Public STKGENFTIADE As Integer = 0
            Public STKGENFTTIP As Integer = 0
            Public STKGENFTMUH As Integer = 0
        End Class

        ''' <summary>A stock type with its general type, as ManageStok.GetFisTipList joins them.</summary>
        Public Class StokWithGenel
            Public Stok As Stok
            Public StokGenel As StokGenel
        End Class

        ''' <summary>IRSFISTIP row; the members are those of ModelIrsaliyeGrup.IRSFISTIP.</summary>
        Public Class Irsaliye
            Inherits ModelIrsaliyeGrup.IRSFISTIP
        End Class

        ''' <summary>IRSGENFISTIP row (master).</summary>
        Public Class IrsaliyeGenel
            Public IRSGENFTTIP As Integer = 0
            Public IRSGENFTKAYONC As Integer = 0
            Public IRSGENFTIADE As Integer = 0
            Public IRSGENFTSTK As Integer = 0
        End Class

        ''' <summary>TURTFISTIP row: the stock exit and entry types a production type uses.</summary>
        Public Class Uretim
            Public URTFTEVRAKNO As Integer = 0
            Public URTFTSTKGIRFTNO As Integer = 0
            Public URTFTSTKCIKFTNO As Integer = 0
        End Class

        ''' <summary>TURTGENFISTIP row (master); callers take it but read no member.</summary>
        Public Class UretimGenel
        End Class

        ''' <summary>
        ''' What ManageFisTip.ParamFisTip returns: one object per class above, all created empty, so
        ''' the modules that were not read give defaults instead of Nothing.
        ''' </summary>
        Public Class Parametreler
            Public Banka As New Banka
            Public BankaGenel As New BankaGenel
            Public Fatura As New Fatura
            Public FaturaGenel As New FaturaGenel
            Public Muhasebe As New Muhasebe
            Public MuhasebeGenel As New MuhasebeGenel
            Public Cari As New Cari
            Public CariGenel As New CariGenel
            Public Kasa As New Kasa
            Public KasaGenel As New KasaGenel
            Public Siparis As New Siparis
            Public SiparisGenel As New SiparisGenel
            Public Stok As New Stok
            Public StokGenel As New StokGenel
            Public Irsaliye As New Irsaliye
            Public IrsaliyeGenel As New IrsaliyeGenel
            Public Uretim As New Uretim
            Public UretimGenel As New UretimGenel
        End Class
    End Class
End Namespace
