Imports System.IO
Imports System.Windows.Forms
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the stand-in server from stubs/ once for all tests, on a port of its own, with a scanner
''' table and an update folder in a temporary folder. Each test works in a new empty working directory.
''' </summary>
Public Module StandIn

    Public Const BASE_URL As String = "http://localhost:8766"
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "AlroRioTests")
    Public ReadOnly UpdateFolder As String = Path.Combine(Folder, "update")
    Private mServer As StubServer

    ''' <summary>
    ''' A default provider pointed at the stand-in.
    ''' </summary>
    Public Function NewProvider() As QuickOrderServiceURLProvider
        If mServer Is Nothing Then
            If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
            If Directory.Exists(Path.Combine(Application.StartupPath, "archive")) Then Directory.Delete(Path.Combine(Application.StartupPath, "archive"), True)
            Directory.CreateDirectory(UpdateFolder)
            File.WriteAllLines(Path.Combine(Folder, "scanners.txt"), New String() {"0807179;massiveart;D", "0912001;hybris;Q"})
            mServer = New StubServer(8766, Path.Combine(Folder, "scanners.txt"), UpdateFolder)
            mServer.Start()
        End If
        Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Folder, Guid.NewGuid().ToString())).FullName
        Dim provider As New QuickOrderServiceURLProvider()
        provider.URL = BASE_URL & "/massiveart"
        provider.ScannerLookupURL = BASE_URL & "/scanners"
        provider.UpdateURL = BASE_URL & "/update"
        Return provider
    End Function

End Module
