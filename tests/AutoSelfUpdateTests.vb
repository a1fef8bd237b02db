Imports System.IO
Imports Xunit

Public Class AutoSelfUpdateTests

    <Fact>
    Public Sub OfferedProgramFileIsReadAndSwappedWithABackup()
        ' This only works if the assembly holding AutoSelfUpdate is named AlroRio.exe, because
        ' download asks for UpdateURL plus "/" plus that assembly's file name.
        Dim updater As New AutoSelfUpdate()
        updater.URLProvider = StandIn.NewProvider()
        Dim programFile As String = GetType(AutoSelfUpdate).Assembly.Location
        File.Copy(programFile, Path.Combine(StandIn.UpdateFolder, "AlroRio.exe"), True)

        ' The offered file is a byte copy of the program file, so the version read from the
        ' downloaded temp file equals the local one.
        Assert.Equal(FileVersionInfo.GetVersionInfo(programFile).ProductVersion, updater.getRemoteVersion())
        updater.runSelfUpdate()
        Assert.True(File.Exists(programFile & ".bak"))
        ' The old file was moved to the .bak name and the downloaded copy moved into its place, so
        ' both hold the same bytes.
        Assert.Equal(File.ReadAllBytes(programFile & ".bak"), File.ReadAllBytes(programFile))
        updater.cleanUpBackup()
        Assert.False(File.Exists(programFile & ".bak"))
    End Sub

    <Fact>
    Public Sub NothingOfferedOrNothingListeningIsReported()
        Dim updater As New AutoSelfUpdate()
        updater.URLProvider = StandIn.NewProvider()
        File.Delete(Path.Combine(StandIn.UpdateFolder, "AlroRio.exe"))

        Assert.Throws(Of UpdateException)(Sub() updater.runSelfUpdate())
        ' download runs before any File.Move, so a failed download leaves the program file in
        ' place.
        Assert.True(File.Exists(GetType(AutoSelfUpdate).Assembly.Location))
        updater.URLProvider.UpdateURL = "http://localhost:1/update"
        ' Nothing listens on port 1, so the WebException has no Response and is reported as
        ' UpdateConnectionException.
        Assert.Throws(Of UpdateConnectionException)(Function() updater.getRemoteVersion())
    End Sub

End Class
