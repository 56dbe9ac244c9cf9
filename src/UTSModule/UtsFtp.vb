' Provides one process-wide FluentFTP helper for uploading, downloading and checking files on a
' fixed server. InitConnectParams must run before the first CreateObject, because the constructor
' copies the shared port, user and password only once. Every operation opens its own FtpClient,
' connects with AutoConnect, does its work, disconnects and disposes the client. Certificates are
' accepted only when they have no SSL policy errors. The batch upload runs without encryption and
' moves files it could not send into a backup folder.
Option Compare Text
Imports FluentFTP
Imports System.Threading
Imports System.Net.Security

Namespace UTSModule
Public Class UtsFtp 
    Private Shared _object As UtsFtp
    ''' <summary>
    ''' These shared values are read only when the single instance is built; changing them later
    ''' does not affect it.
    ''' </summary>
    Private Shared FtpPort As Integer
    Private Shared FtpUser As String
    Private Shared FtpPwd As String
    Private _ftpUser As String
    Private _ftpPwd As String
    Private _ftpPort As Integer
    Private _ftpHost As String
    Dim Default_FTP_Host As String = "oa-server.example"
    Private Shared ReadOnly InitLock As New Object
    ''' <summary>
    ''' 获取SFTP的参数
    ''' </summary>
    ''' <param name="port"></param>
    ''' <param name="user"></param>
    ''' <param name="pwd"></param>
    Public Shared Sub InitConnectParams(port As Integer, user As String, pwd As String)
        FtpPort = port
        FtpUser = user
        FtpPwd = pwd
    End Sub
    Public Shared Function CreateObject() As UtsFtp
        ' Double-checked creation: the outer test avoids locking once the instance exists, and the
        ' inner test stops two threads that both saw Nothing from creating two instances.
        If _object Is Nothing Then
            SyncLock InitLock
                Thread.MemoryBarrier()
                If _object Is Nothing Then
                    ' The host is fixed here and can be replaced only afterwards through FtpHost,
                    ' which changes it for every caller of the shared instance.
                    _object = New UtsFtp("nas-server.example", FtpPort, FtpUser, FtpPwd)
                End If
            End SyncLock
        End If
        Return _object
    End Function

    Private Sub New(ByVal host As String, ByVal port As Integer, ByVal user As String, ByVal pwd As String)
        _ftpHost = host
        _ftpPort = port
        _ftpUser = user
        _ftpPwd = pwd
    End Sub
    Public Property FtpHost As String
        Get
            Return _ftpHost
        End Get
        Set(value As String)
            _ftpHost = value
        End Set
    End Property
    ''' <summary>
    ''' Callback used for evaluating FTPS certificates
    ''' </summary>
    ''' <param name="control">Connection on which the certificate callback is set</param>
    Private Sub OnValidateCertificate(control As FtpClient, e As FtpSslValidationEventArgs)
        ' Any chain, name or availability error rejects the certificate, and the encrypted
        ' connection then fails.
        e.Accept = (e.PolicyErrors = SslPolicyErrors.None)
    End Sub
    ''' <summary>
    ''' Checks the existence of a file. Obviously only useful for individual files.
    ''' </summary>
    ''' <param name="path">Path of the file</param>
    ''' <returns>True if it exists, False if it doesn't</returns>
    Public Function FtpFileExists(path As String) As Boolean
        ' The Using block disposes the client even when AutoConnect or FileExists throws, in which
        ' case the exception reaches the caller instead of a False result.
        Using ftp As FtpClient = New FtpClient(_ftpHost, _ftpPort, _ftpUser, _ftpPwd)
            AddHandler ftp.ValidateCertificate, New FtpSslValidation(AddressOf OnValidateCertificate)
            ftp.EncryptionMode = FtpEncryptionMode.Auto
            ftp.AutoConnect()
            FtpFileExists = ftp.FileExists(path)
            ftp.Disconnect()
        End Using
    End Function
    Public Sub CreateDir(remoteDir As String, Optional force As Boolean = False)
        Using conn As New FtpClient(FtpHost, _ftpPort, _ftpUser, _ftpPwd)
            AddHandler conn.ValidateCertificate, New FtpSslValidation(AddressOf OnValidateCertificate)
            conn.EncryptionMode = FtpEncryptionMode.Auto
            conn.AutoConnect()
            ' force is passed unchanged to FluentFTP's CreateDirectory.
            conn.CreateDirectory(remoteDir, force)
            conn.Disconnect()
        End Using
    End Sub

    ''' <summary>
    ''' ftp上传文件
    ''' <param name="remotePath">ftp远程路径</param>
    ''' <param name="loadPath">本地文件路径</param>
    ''' </summary>
    Public Sub FtpUpload(remotePath As String, loadPath As String)
        Using conn As New FtpClient(_ftpHost, _ftpPort, _ftpUser, _ftpPwd)
            AddHandler conn.ValidateCertificate, New FtpSslValidation(AddressOf Me.OnValidateCertificate)
            conn.EncryptionMode = FtpEncryptionMode.Auto
            conn.AutoConnect()
            ' An existing remote file is overwritten, missing remote directories are created (the
            ' True argument), and no transfer verification is done.
            conn.UploadFile(loadPath, remotePath, FtpRemoteExists.Overwrite, True, FtpVerify.None)
            conn.Disconnect()
        End Using
    End Sub
    Public Sub FtpUpload_UdpLogOnly(FtpUploadfile As Dictionary(Of String, String), BAK_Path As String, ByRef FtpUploadReturnMsg As String)

        Using conn As New FtpClient(_ftpHost, _ftpPort, _ftpUser, _ftpPwd)
            AddHandler conn.ValidateCertificate, New FtpSslValidation(AddressOf Me.OnValidateCertificate)
            ' This batch path uses plain FTP with no encryption, unlike the other operations.
            conn.EncryptionMode = FtpEncryptionMode.None
            conn.AutoConnect()
            ' Each key is the remote path and each value the local file. Every file ends up
            ' removed from its local path: it is deleted after a successful upload, or copied to
            ' the backup folder and then deleted.
            For Each _file As KeyValuePair(Of String, String) In FtpUploadfile
                Dim FilePath As String = GetPathFromFileName(_file.Value)
                ' The backup path is BAK_Path followed by the text after the last backslash. For
                ' example, C:\logs\a.txt gives path C:\logs\ (8 characters), Mid from 9 gives
                ' a.txt, and the result is BAK_Path followed by a.txt. BAK_Path therefore needs a
                ' trailing separator.
                Dim File_Name_Path As String = BAK_Path & Mid(_file.Value, FilePath.Length + 1)
                ' An exception thrown by UploadFile leaves the loop, so that file and all later
                ' ones stay where they were.
                Dim U_State = conn.UploadFile(_file.Value, _file.Key, FtpRemoteExists.Overwrite, True, FtpVerify.None)
                If U_State = FtpStatus.Success Then
                    IO.File.Delete(_file.Value)
                    ' The message is overwritten per file, so after the loop it reports only the
                    ' last file. For an empty dictionary it is left unchanged.
                    FtpUploadReturnMsg = "FTP上传成功。"
                Else
                    IO.File.Copy(_file.Value, File_Name_Path, True)
                    IO.File.Delete(_file.Value)
                    FtpUploadReturnMsg = "FTP上传失败，文件已经移动到临时文件夹。"
                End If
            Next
            conn.Disconnect()

        End Using

    End Sub
    Public Sub FtpDownload(remotePath As String, loadPath As String, Optional existMode As FtpLocalExists = FtpLocalExists.Overwrite)
        Using conn As New FtpClient(_ftpHost, _ftpPort, _ftpUser, _ftpPwd)
            AddHandler conn.ValidateCertificate, New FtpSslValidation(AddressOf Me.OnValidateCertificate)
            conn.EncryptionMode = FtpEncryptionMode.Auto
            conn.AutoConnect()
            ' DownloadFile takes the local path first and the remote path second; existMode
            ' decides what happens when the local file already exists.
            conn.DownloadFile(loadPath, remotePath, existMode, FtpVerify.None)
            conn.Disconnect()
        End Using
    End Sub
    Public Sub FtpDownload(FtpDownloadfile As Dictionary(Of String, String), Optional existMode As FtpLocalExists = FtpLocalExists.Overwrite)
        Using conn As New FtpClient(_ftpHost, _ftpPort, _ftpUser, _ftpPwd)
            AddHandler conn.ValidateCertificate, New FtpSslValidation(AddressOf Me.OnValidateCertificate)
            conn.EncryptionMode = FtpEncryptionMode.Auto
            conn.AutoConnect()
            ' Each key is the remote path and each value the local destination. All files share
            ' one connection, and the first failure stops the rest.
            For Each _file As KeyValuePair(Of String, String) In FtpDownloadfile
                conn.DownloadFile(_file.Value, _file.Key, existMode, FtpVerify.None)
            Next
            conn.Disconnect()

        End Using
    End Sub
    Public Function GetPathFromFileName(strFullPath As String, Optional strSplitor As String = "\") As String
        ' Keeps everything up to and including the last separator. A path with no separator gives
        ' an empty string, because InStrRev returns 0.
        Return Left(strFullPath, InStrRev(strFullPath, strSplitor))
    End Function

End Class
End Namespace
