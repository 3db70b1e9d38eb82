Imports ElleVel.Obredex.IO

''' <summary>
''' Runs FileSystem's upload, listing, rename, create and delete against a new temporary folder per
''' test instance.
''' </summary>
Public Class FileSystemTests
    Private ReadOnly fs As New FileSystem
    Private ReadOnly kok As String = GeciciKlasor()

    Private Function Yol(ad As String) As String
        Return System.IO.Path.Combine(kok, ad)
    End Function

    <Fact>
    Public Sub UploadVeDownloadFile_AyniIcerik()
        ' The UTF-8 bytes include Turkish letters, so the Base64 round trip checks that nothing is
        ' altered.
        Dim icerik = System.Text.Encoding.UTF8.GetBytes("fatura içeriği")
        Dim klasor = Yol("yukleme")
        ' The "yukleme" folder does not exist yet and the upload still succeeds, so Upload creates
        ' it. False turns off the existing-file check.
        Assert.True(fs.Upload(System.Convert.ToBase64String(icerik), klasor, "a.txt", False))
        ' With the check on, an existing file is left alone; without it, it is replaced.
        Assert.False(fs.Upload(System.Convert.ToBase64String({1, 2}), klasor, "a.txt", True))
        Assert.Equal(System.Convert.ToBase64String(icerik), fs.DownloadFile(klasor, System.IO.Path.Combine(klasor, "a.txt")))
        Assert.True(fs.Upload(System.Convert.ToBase64String({1, 2}), klasor, "a.txt", False))
        ' File returns the raw bytes of the replaced file.
        Assert.Equal(New Byte() {1, 2}, CType(FileSystem.File(System.IO.Path.Combine(klasor, "a.txt")), Byte()))
        ' "%%%" is not Base64, so decoding fails with FormatException instead of returning False.
        Assert.Throws(Of FormatException)(Function() fs.Upload("%%%", klasor, "b.txt", False))
    End Sub

    <Fact>
    Public Sub Listeler_YenidenAdlandirVeOnEkleSil()
        ' Two names start with "rapor" in different letter cases.
        System.IO.File.WriteAllText(Yol("rapor_1.pdf"), "1")
        System.IO.File.WriteAllText(Yol("RAPOR_2.pdf"), "2")
        System.IO.File.WriteAllText(Yol("resim.png"), "3")
        System.IO.Directory.CreateDirectory(Yol("alt"))
        ' The three files are counted and the subfolder is not.
        Assert.Equal(3, fs.GetPathFileList(kok).Count)
        Assert.Equal("alt", fs.GetPathFolderList(kok).Single().Name)
        ' A missing folder gives an empty list, and the folder exists afterwards, so listing
        ' creates it.
        Assert.Empty(fs.GetPathFileList(Yol("yok")))
        Assert.True(FileSystem.DirectoryExists(Yol("yok")))

        ' Rename takes a full source path and a bare new name, and it works for folders as well as
        ' files.
        fs.Rename(Yol("resim.png"), "logo.png")
        Assert.True(FileSystem.FileExists(Yol("logo.png")))
        Assert.False(FileSystem.FileExists(Yol("resim.png")))
        fs.Rename(Yol("alt"), "arsiv")
        Assert.True(FileSystem.DirectoryExists(Yol("arsiv")))

        ' The prefix match ignores case: rapor_1.pdf and RAPOR_2.pdf are both deleted, so the call
        ' returns 2.
        Assert.Equal(2, fs.DeleteFile(kok, "rapor"))
        Assert.Equal("logo.png", fs.GetPathFileList(kok).Single().Name)
        ' Renaming a file that does not exist throws.
        Assert.Throws(Of Exception)(Function() fs.Rename(Yol("hic.txt"), "x.txt"))
    End Sub

    <Fact>
    Public Sub CreateVeDelete()
        ' Create needs a path ending in a backslash, so one is added here. "eksik" without it is
        ' refused below.
        Dim yeni = Yol("yeni") & "\"
        Assert.StartsWith("Klasör oluşturuldu", fs.Create(yeni))
        Assert.True(FileSystem.DirectoryExists(yeni))
        Dim tekrar = Assert.Throws(Of Exception)(Function() fs.Create(yeni))
        Assert.Contains("zaten mevcut", tekrar.Message)
        Assert.Contains("'\\' ile bitmelidir", Assert.Throws(Of Exception)(Function() fs.Create(Yol("eksik"))).Message)

        System.IO.File.WriteAllText(Yol("sil.txt"), "x")
        ' Delete handles both files and folders with their contents, and its message says which it
        ' removed.
        Assert.StartsWith("Dosya silindi", fs.Delete(Yol("sil.txt")))
        Assert.StartsWith("Klasör ve içeriği silindi", fs.Delete(yeni))
        Assert.False(FileSystem.DirectoryExists(yeni))
        ' Deleting the same file a second time throws.
        Assert.Contains("mevcut değil", Assert.Throws(Of Exception)(Function() fs.Delete(Yol("sil.txt"))).Message)
    End Sub

    <Fact>
    Public Sub IsImageFormat_UzantiyaGore()
        ' Under the Turkish culture the extension must still match in any case, as in "a.PNG".
        TurkceKultur()
        Assert.True(FileSystem.IsImageFormat("a.PNG"))
        ' The path does not have to exist; only the extension counts.
        Assert.True(FileSystem.IsImageFormat("/yok/b.jpeg"))
        Assert.True(FileSystem.IsImageFormat("c.tiff"))
        Assert.True(FileSystem.IsImageFormat("e.gif"))
        ' IsImageFormat2 takes the extension itself, dot included.
        Assert.True(FileSystem.IsImageFormat2(".gif"))
        Assert.False(FileSystem.IsImageFormat("d.pdf"))
        ' "png" has no dot and so no extension, so it is not treated as an image.
        Assert.False(FileSystem.IsImageFormat("png"))
    End Sub

End Class
