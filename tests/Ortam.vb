Imports System.Globalization
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What every test shares: the Turkish culture the calling programs run under, the checkout's
''' folders and a fresh temporary folder.
''' </summary>
Public Module Ortam

    Public Sub TurkceKultur()
        Dim tr As New CultureInfo("tr-TR")
        Thread.CurrentThread.CurrentCulture = tr
        CultureInfo.DefaultThreadCurrentCulture = tr
    End Sub

    ''' <summary>The checkout's root: the folder above the test assembly that holds the solution.</summary>
    Public Function KokKlasor() As String
        Dim klasor As New System.IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While klasor IsNot Nothing AndAlso Not System.IO.File.Exists(System.IO.Path.Combine(klasor.FullName, "ElleVelObredex.slnx"))
            klasor = klasor.Parent
        End While
        Return klasor.FullName
    End Function

    Public Function GeciciKlasor() As String
        Dim yol = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "obredex-test-" & Guid.NewGuid().ToString("N"))
        System.IO.Directory.CreateDirectory(yol)
        Return yol
    End Function

End Module
