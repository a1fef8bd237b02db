Imports System.IO
Imports System.Net

''' <summary>
''' Class AutoSelfUpdate replaces the program file by the one offered at the
''' update location of the QuickOrderServiceURLProvider. The new version runs
''' from the next start; the old program file is kept as a backup until then.
''' </summary>
''' <remarks></remarks>
Public Class AutoSelfUpdate

#Region "Membervariables"
    Private mQuickOrderServiceURLProvider As QuickOrderServiceURLProvider 'contains the update location
    Private mstrProgramFile As String = System.Reflection.Assembly.GetExecutingAssembly().Location 'running program file
#End Region

#Region "Constants"
    Private Const BACKUP_FILE_EXTENSION As String = ".bak" 'appended to the program file name of the backup
    Private Const DOWNLOAD_FILE_EXTENSION As String = ".new" 'appended to the program file name while downloading
#End Region

    Public Property URLProvider() As QuickOrderServiceURLProvider
        Get
            Return mQuickOrderServiceURLProvider
        End Get
        Set(ByVal Value As QuickOrderServiceURLProvider)
            mQuickOrderServiceURLProvider = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads the product version of the program file offered at the update location.
    ''' </summary>
    Public Function getRemoteVersion() As String
        Dim strTempFile As String = Path.GetTempFileName()
        Try
            download(strTempFile)
            Return FileVersionInfo.GetVersionInfo(strTempFile).ProductVersion
        Finally
            File.Delete(strTempFile)
        End Try
    End Function

    ''' <summary>
    ''' Downloads the offered program file and puts it in place of the running one,
    ''' which is renamed to the backup file.
    ''' </summary>
    Public Sub runSelfUpdate()
        Dim strNewFile As String = mstrProgramFile & DOWNLOAD_FILE_EXTENSION

        download(strNewFile)
        Try
            cleanUpBackup()
            File.Move(mstrProgramFile, mstrProgramFile & BACKUP_FILE_EXTENSION)
            File.Move(strNewFile, mstrProgramFile)
        Catch ex As Exception
            Throw New UpdateException("Replacing '" & mstrProgramFile & "' failed. Detailed message: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the backup that an earlier update left behind.
    ''' </summary>
    Public Sub cleanUpBackup()
        If File.Exists(mstrProgramFile & BACKUP_FILE_EXTENSION) Then File.Delete(mstrProgramFile & BACKUP_FILE_EXTENSION)
    End Sub

    Private Sub download(ByVal targetFile As String)
        Dim strSource As String = mQuickOrderServiceURLProvider.UpdateURL & "/" & Path.GetFileName(mstrProgramFile)

        Try
            Using wc As New WebClient()
                wc.DownloadFile(strSource, targetFile)
            End Using
        Catch ex As WebException When ex.Response Is Nothing
            Throw New UpdateConnectionException("Update location '" & strSource & "' cannot be reached. Detailed message: " & ex.Message)
        Catch ex As Exception
            Throw New UpdateException("Download of '" & strSource & "' failed. Detailed message: " & ex.Message)
        End Try
    End Sub

End Class

Public Class UpdateException
    Inherits System.Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class UpdateConnectionException
    Inherits System.Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
