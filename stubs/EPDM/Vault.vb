' Stand-in for the PDM vault interop (EPDM.Interop.epdm) of a CAD system's document vault, which can't be had
' here. The vaults are folders under the folder the environment variable OBREDEX_PDM_KASA names: vault "X" is
' the folder X there. A search finds files by name anywhere in the vault; a file's local copy is the file itself.
Imports System.IO

Namespace EPDM.Interop.epdm
    Public Interface IEdmSearchResult5
        ReadOnly Property Path As String
    End Interface

    Public Interface IEdmSearch5
        Property FileName As String
        Function GetFirstResult() As IEdmSearchResult5
    End Interface

    Public Interface IEdmFolder5
        ReadOnly Property ID As Integer
        ReadOnly Property LocalPath As String
    End Interface

    Public Interface IEdmFile5
        ReadOnly Property Name As String
        Sub GetFileCopy(hParentWnd As Integer, ByRef poVersionNoOrRevisionName As Object, ByRef poPathOrFolderID As Object, lEdmGetFlags As Integer, bsNewFileName As String)
        Function GetLocalPath(lFolderID As Integer) As String
    End Interface

    Public Class EdmVault5
        Private kasa As String

        Public ReadOnly Property IsLoggedIn As Boolean
            Get
                Return kasa IsNot Nothing
            End Get
        End Property

        ''' <summary>Opens vault bsVaultName; any user and password are accepted, a missing vault is refused.</summary>
        Public Sub Login(bsUserName As String, bsPassword As String, bsVaultName As String)
            Dim kok = Environment.GetEnvironmentVariable("OBREDEX_PDM_KASA")
            Dim klasor = If(String.IsNullOrEmpty(kok), Nothing, System.IO.Path.Combine(kok, If(bsVaultName, "")))
            If klasor Is Nothing OrElse String.IsNullOrEmpty(bsVaultName) OrElse Not Directory.Exists(klasor) Then
                Throw New Runtime.InteropServices.COMException("Kasa bulunamadı: " & bsVaultName)
            End If
            kasa = klasor
        End Sub

        Public Function CreateSearch() As IEdmSearch5
            Return New Arama(Kok())
        End Function

        Public Function GetFolderFromPath(bsFolderPath As String) As IEdmFolder5
            Dim tam = System.IO.Path.GetFullPath(bsFolderPath)
            If Not Directory.Exists(tam) OrElse Not Icinde(tam) Then Return Nothing
            Return New Klasor(tam)
        End Function

        Public Function GetFileFromPath(bsFilePath As String, ByRef ppoRetParentFolder As IEdmFolder5) As IEdmFile5
            Dim tam = System.IO.Path.GetFullPath(bsFilePath)
            If Not File.Exists(tam) OrElse Not Icinde(tam) Then Return Nothing
            ppoRetParentFolder = New Klasor(System.IO.Path.GetDirectoryName(tam))
            Return New Dosya(tam)
        End Function

        Private Function Kok() As String
            If kasa Is Nothing Then Throw New Runtime.InteropServices.COMException("Kasaya giriş yapılmadı.")
            Return kasa
        End Function

        Private Function Icinde(yol As String) As Boolean
            Return yol.StartsWith(System.IO.Path.GetFullPath(Kok()), StringComparison.Ordinal)
        End Function

        Private Class Arama
            Implements IEdmSearch5
            Private ReadOnly kok As String
            Public Property FileName As String Implements IEdmSearch5.FileName
            Public Sub New(kok As String)
                Me.kok = kok
            End Sub
            Public Function GetFirstResult() As IEdmSearchResult5 Implements IEdmSearch5.GetFirstResult
                Dim bulunan = Directory.EnumerateFiles(kok, "*", SearchOption.AllDirectories).
                    Where(Function(f) String.Equals(System.IO.Path.GetFileName(f), FileName, StringComparison.OrdinalIgnoreCase)).
                    OrderBy(Function(f) f, StringComparer.Ordinal).FirstOrDefault()
                Return If(bulunan Is Nothing, Nothing, New Sonuc(bulunan))
            End Function
        End Class

        Private Class Sonuc
            Implements IEdmSearchResult5
            Public ReadOnly Property Path As String Implements IEdmSearchResult5.Path
            Public Sub New(path As String)
                Me.Path = path
            End Sub
        End Class

        Private Class Klasor
            Implements IEdmFolder5
            Public ReadOnly Property LocalPath As String Implements IEdmFolder5.LocalPath
            Public Sub New(yol As String)
                LocalPath = yol
            End Sub
            Public ReadOnly Property ID As Integer Implements IEdmFolder5.ID
                Get
                    ' This stub derives the ID from a hash of the path, with the mask keeping it
                    ' non-negative, whereas the real vault returns the ID its database gave the
                    ' folder.
                    Return StringComparer.Ordinal.GetHashCode(LocalPath) And &H7FFFFFFF
                End Get
            End Property
        End Class

        ''' <summary>A vault file: its local copy is the file in the vault folder.</summary>
        Private Class Dosya
            Implements IEdmFile5
            Private ReadOnly yol As String
            Public Sub New(yol As String)
                Me.yol = yol
            End Sub
            Public ReadOnly Property Name As String Implements IEdmFile5.Name
                Get
                    Return System.IO.Path.GetFileName(yol)
                End Get
            End Property
            ''' <summary>
            ''' This stub ignores every argument and copies nothing, throwing only if the file has
            ''' left the vault folder, whereas the real interop fetches the requested version into
            ''' the local cache.
            ''' </summary>
            Public Sub GetFileCopy(hParentWnd As Integer, ByRef poVersionNoOrRevisionName As Object, ByRef poPathOrFolderID As Object, lEdmGetFlags As Integer, bsNewFileName As String) Implements IEdmFile5.GetFileCopy
                If Not File.Exists(yol) Then Throw New Runtime.InteropServices.COMException("Dosya kasada yok: " & yol)
            End Sub
            Public Function GetLocalPath(lFolderID As Integer) As String Implements IEdmFile5.GetLocalPath
                Return yol
            End Function
        End Class
    End Class
End Namespace
