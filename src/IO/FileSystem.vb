' Wraps System.IO and My.Computer.FileSystem calls that manage folders and files under given
' paths: checking existence, creating, deleting, renaming, listing, saving uploads and returning
' file contents as bytes or Base64. The listing methods fill FileList and FolderList records from
' FileInfo and DirectoryInfo, and DownloadFile reuses GetPathFileList to locate a file before
' reading it. The class has no fields, so the instance methods keep no state between calls and a
' new FileSystem can serve each call. Failures surface as exceptions, several of them rewrapped
' with Turkish messages, while success results are Booleans, counts or Turkish status strings.
Namespace IO
Public Class FileSystem
    Public Class FileSystemModel
        Public Property FileName As String
        Public Property FullPath As String
        Public Property Extension As String
        Public Property Size As String
    End Class
    ''' <summary>
    ''' Folder entry built by GetPathFolderList from DirectoryInfo; it uses public fields rather
    ''' than properties.
    ''' </summary>
    Public Class FolderList
        Public FullName As String
        Public Name As String
        Public CreateTime As DateTime
    End Class
    ''' <summary>
    ''' File entry built by GetPathFileList from FileInfo: Path holds the containing directory, Ext
    ''' the extension with its leading dot, and Length the size in bytes.
    ''' </summary>
    Public Class FileList
        Public Property FullName As String
        Public Property Name As String
        Public Property CreateTime As DateTime
        Public Property Ext As String
        Public Property Length As Long
        Public Property Path As String
    End Class
    ''' <summary>
    ''' Returns the whole file as a byte array when it exists and Nothing otherwise; with no
    ''' declared return type the result reaches callers as Object.
    ''' </summary>
    Public Shared Function File(ByVal FilePath As String)
        Try
            If FileExists(FilePath) Then
                Dim icerik As Byte()
                icerik = System.IO.File.ReadAllBytes(FilePath)
                Return icerik
            End If
        Catch ex As Exception
            Throw
        End Try

    End Function
    Public Function Create(ByVal path As String) As String
        Try
            ' Only a path ending in a backslash is treated as a folder path, and an existing
            ' folder counts as a failure rather than a no-op. Every exception, including these
            ' two, is rewrapped below with the original kept as InnerException.
            If path.EndsWith("\") Then
                If Not System.IO.Directory.Exists(path) Then
                    System.IO.Directory.CreateDirectory(path)
                    Return $"Klasör oluşturuldu: {path}"
                Else
                    Throw New Exception("Klasör zaten mevcut, oluşturma başarısız.")
                End If
            Else
                Throw New Exception("Geçersiz klasör yolu. Klasör yolu bir '\\' ile bitmelidir.")
            End If
        Catch ex As Exception
            Throw New Exception($"Klasör oluşturulurken bir hata oluştu: {ex.Message}", ex)
        End Try
    End Function
    Public Shared Function FileExists(ByVal FilePath As String) As Boolean
        Try
            Return My.Computer.FileSystem.FileExists(FilePath)
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function Delete(ByVal path As String) As String
        Try
            ' Directories are tried before files, and a directory is removed recursively together
            ' with all its contents.
            If System.IO.Directory.Exists(path) Then
                System.IO.Directory.Delete(path, True)
                Return $"Klasör ve içeriği silindi: {path}"
            ElseIf System.IO.File.Exists(path) Then
                System.IO.File.Delete(path)
                Return $"Dosya silindi: {path}"
            Else
                Throw New Exception("Belirtilen yol mevcut değil.")
            End If
        Catch ex As Exception
            Throw New Exception($"Hata oluştu: {ex.Message}")
        End Try
    End Function
    Public Shared Function DirectoryExists(ByVal Directory As String) As Boolean
        Try
            Return My.Computer.FileSystem.DirectoryExists(Directory)
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Shared Function FolderDatatable(ByVal Directory As String) As Boolean
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function Upload(ByVal base64String As String, ByVal folderPath As String, ByVal fileName As String, ByVal DosyaVarMiKontrol As Boolean) As Boolean
        Try
            ' The target folder is created up front and stays in place even if decoding or writing
            ' fails later.
            If Not System.IO.Directory.Exists(folderPath) Then System.IO.Directory.CreateDirectory(folderPath)
            Dim tamDosyaYolu As String = System.IO.Path.Combine(folderPath, fileName)
            Try
                ' Decoding happens before the existence check, so malformed Base64 throws before
                ' any existing file is deleted.
                Dim bytes() As Byte = System.Convert.FromBase64String(base64String)
                If System.IO.File.Exists(tamDosyaYolu) Then
                    ' With the check flag set, an existing file is kept and False is returned;
                    ' otherwise the file is deleted and replaced.
                    If DosyaVarMiKontrol = True Then Return False
                    System.IO.File.Delete(tamDosyaYolu)
                End If
                System.IO.File.WriteAllBytes(tamDosyaYolu, bytes)
                Return True
            Catch ex As Exception
                Throw ex
            End Try
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function DeleteFile(ByVal konum As String, ByVal prefix As String) As Integer
        Try
            If Not System.IO.Directory.Exists(konum) Then Throw New System.IO.DirectoryNotFoundException("Belirtilen klasör bulunamadı: " & konum)
            ' GetFiles without a pattern lists only the top level, so subfolders are not searched.
            Dim dosyalar As String() = System.IO.Directory.GetFiles(konum)
            Dim silinenDosyaSayisi As Integer = 0

            For Each dosya In dosyalar
                Dim dosyaAdi As String = System.IO.Path.GetFileName(dosya)

                ' The prefix match ignores case: prefix "tmp" removes "TMP_a.txt" and "tmp1.log"
                ' but not "a_tmp.txt". If a delete throws, the files already removed stay removed
                ' and no count is returned.
                If dosyaAdi.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) Then
                    System.IO.File.Delete(dosya)
                    silinenDosyaSayisi += 1
                End If
            Next

            Return silinenDosyaSayisi
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function IsImageFormat(ByVal FileName As String) As Boolean
        Try
            Dim fi As New System.IO.FileInfo(FileName)
            Dim imageFormat As Boolean = True
            ' ToUpper uses the current culture. The GIF and TIFF entries with a dotted capital İ
            ' match ".gif" and ".tiff" where i uppercases to İ, as in Turkish.
            Select Case fi.Extension.ToUpper
                Case ".PNG", ".JPG", ".GIF", ".GİF", ".WEBP", ".TİFF", ".SVG", ".BMP", ".JPEG"
                Case Else
                    imageFormat = False
            End Select
            Return imageFormat
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Takes the extension itself with its dot: ".png" becomes ".PNG" and matches, while "png" or a
    ''' full file name does not.
    ''' </summary>
    Public Shared Function IsImageFormat2(ByVal Exists As String) As Boolean
        Try
            Dim imageFormat As Boolean = True
            Select Case Exists.ToString.ToUpper
                Case ".PNG", ".JPG", ".GIF", ".GİF", ".WEBP", ".TİFF", ".SVG", ".BMP", ".JPEG"
                Case Else
                    imageFormat = False
            End Select
            Return imageFormat
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Shared Sub SaveFile(fileStream As System.IO.MemoryStream, targetFilePath As String)
        Try
            Dim directory As String = System.IO.Path.GetDirectoryName(targetFilePath)
            ' GetDirectoryName gives the folder part of the target, which is created if missing so
            ' the FileStream can open.
            If Not System.IO.Directory.Exists(directory) Then System.IO.Directory.CreateDirectory(directory)
            Using fileStream1 As New System.IO.FileStream(targetFilePath, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                ' FileMode.Create overwrites any existing file. CopyTo starts at the
                ' MemoryStream's current Position, so the caller must rewind the stream to save
                ' its full content.
                fileStream.CopyTo(fileStream1)
            End Using
        Catch ex As Exception
            Throw New Exception("Dosya kaydedilirken hata oluştu: " & ex.Message)
        End Try
    End Sub
    Public Function GetPathFileList(ByVal _path As String) As List(Of FileList)
        Try
            Dim fileItems As New List(Of FileList)
            ' A missing folder is created, so the result is then an empty list instead of an
            ' error; only top-level files are listed.
            If Not System.IO.Directory.Exists(_path) Then System.IO.Directory.CreateDirectory(_path)
            For Each _File In System.IO.Directory.GetFiles(_path)
                Dim item As New System.IO.FileInfo(_File)
                fileItems.Add(New FileList With {.FullName = item.FullName, .Path = item.DirectoryName, .Name = item.Name, .CreateTime = item.CreationTime, .Ext = item.Extension, .Length = item.Length})
            Next
            Return fileItems
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function GetPathFolderList(ByVal Path As String) As List(Of FolderList)
        Try
            ' As in GetPathFileList, a missing folder is created and only its immediate subfolders
            ' are returned.
            If Not System.IO.Directory.Exists(Path) Then System.IO.Directory.CreateDirectory(Path)
            Dim PathList As New List(Of FolderList)
            For Each _File In System.IO.Directory.GetDirectories(Path)
                Dim item As New System.IO.DirectoryInfo(_File)
                PathList.Add(New FolderList With {.FullName = item.FullName, .Name = item.Name, .CreateTime = item.CreationTime})
            Next
            Return PathList
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function DownloadFile(ByVal _path As String, ByVal fullName As String) As String
        Try
            ' Lists _path and finds the entry whose FullName equals fullName as given, so fullName
            ' has to be written the way FileInfo.FullName reports it.
            Dim Files As List(Of FileList) = GetPathFileList(_path)
            Dim item As FileList = Files.Find(Function(f) f.FullName = fullName)
            If Not System.IO.Directory.Exists(item.Path) Then
                Throw New Exception($"Belirtilen yol mevcut değil veya erişilemez: {fullName}")
            End If
            ' The bytes are read from fullName and returned as Base64, the same encoding that
            ' Upload accepts.
            Dim fileBytes As Byte() = System.IO.File.ReadAllBytes(fullName)
            Dim base64String As String = System.Convert.ToBase64String(fileBytes)
            Return base64String
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function Rename(ByVal path As String, ByVal newName As String) As String
        Try
            ' newName must be a bare name, not a path, and the item stays in its current folder.
            ' Directories are checked before files.
            If System.IO.Directory.Exists(path) Then
                My.Computer.FileSystem.RenameDirectory(path, newName)
                Return $"Klasör yeniden adlandırıldı: {newName}"
            ElseIf System.IO.File.Exists(path) Then
                My.Computer.FileSystem.RenameFile(path, newName)
                Return $"Dosya yeniden adlandırıldı: {newName}"
            Else
                Throw New Exception($"Belirtilen yol mevcut değil veya erişilemez: {path}")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
End Namespace
