' Stand-in for Tamir.SharpSsh (SFTP and SCP transfers), which no package registry serves. Only the
' members the SFTP/SCP plugin calls; the work is handed on to SSH.NET (Renci.SshNet).
Imports System.IO
Imports Renci.SshNet
Imports Renci.SshNet.Common

Public Delegate Sub FileTransferEvent(ByVal src As String, ByVal dst As String, ByVal transferredBytes As Integer, ByVal totalBytes As Integer, ByVal message As String)

''' <summary>
''' A connection to an SSH server that puts files, logging in with a password and/or key files.
''' </summary>
Public MustInherit Class SshTransferProtocolBase
    Public Event OnTransferStart As FileTransferEvent
    Public Event OnTransferProgress As FileTransferEvent
    Public Event OnTransferEnd As FileTransferEvent

    Private ReadOnly _host, _user As String
    Private _password As String
    Private _port As Integer = 22
    Private keys As New List(Of PrivateKeyFile)
    Private cancelled As Boolean

    Protected Sub New(ByVal host As String, ByVal user As String)
        _host = host
        _user = user
    End Sub

    Public ReadOnly Property Host() As String
        Get
            Return _host
        End Get
    End Property

    Public ReadOnly Property Port() As Integer
        Get
            Return _port
        End Get
    End Property

    Public WriteOnly Property Password() As String
        Set(ByVal value As String)
            _password = value
        End Set
    End Property

    Public Sub AddIdentityFile(ByVal file As String)
        keys.Add(New PrivateKeyFile(file))
    End Sub

    Public Sub Connect(ByVal port As Integer)
        _port = port
        Dim methods As New List(Of AuthenticationMethod)
        If _password IsNot Nothing Then methods.Add(New PasswordAuthenticationMethod(_user, _password))
        If keys.Count > 0 Then methods.Add(New PrivateKeyAuthenticationMethod(_user, keys.ToArray))
        Connect(New ConnectionInfo(_host, port, _user, methods.ToArray))
    End Sub

    Protected MustOverride Sub Connect(ByVal info As ConnectionInfo)
    Protected MustOverride Sub Upload(ByVal source As Stream, ByVal remotePath As String)
    Public MustOverride Sub Mkdir(ByVal path As String)
    ''' <summary>Ends the connection; also where none was made.</summary>
    Public MustOverride Sub Close()

    ''' <summary>
    ''' Sends the stream to the remote file, raising the transfer events, the last progress once the
    ''' bytes have gone; a Cancel from a handler ends the transfer without an error or OnTransferEnd.
    ''' </summary>
    Public Sub Put(ByVal source As Stream, ByVal remotePath As String)
        cancelled = False
        Dim total As Integer = CInt(source.Length - source.Position)
        RaiseEvent OnTransferStart("", remotePath, 0, total, "")
        If cancelled Then Exit Sub
        Dim ps As New ProgressStream(source, Me, remotePath, total)
        Try
            Upload(ps, remotePath)
        Catch ex As Exception When cancelled
            Exit Sub
        End Try
        ' The bytes have gone only now; a Cancel asked meanwhile is seen here.
        RaiseProgress(remotePath, ps.Transferred, total)
        If cancelled Then Exit Sub
        RaiseEvent OnTransferEnd("", remotePath, ps.Transferred, total, "")
    End Sub

    Public Sub Cancel()
        cancelled = True
    End Sub

    ''' <summary>
    ''' Reads the source for the upload, raising OnTransferProgress and stopping after a Cancel.
    ''' </summary>
    Private Class ProgressStream
        Inherits Stream
        Private ReadOnly source As Stream, owner As SshTransferProtocolBase, dst As String, total As Integer
        Public Transferred As Integer

        Public Sub New(ByVal source As Stream, ByVal owner As SshTransferProtocolBase, ByVal dst As String, ByVal total As Integer)
            Me.source = source
            Me.owner = owner
            Me.dst = dst
            Me.total = total
        End Sub

        Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            If owner.cancelled Then Throw New OperationCanceledException
            Dim n As Integer = source.Read(buffer, offset, count)
            Transferred += n
            If n > 0 Then owner.RaiseProgress(dst, Transferred, total)
            If owner.cancelled Then Throw New OperationCanceledException
            Return n
        End Function

        Public Overrides ReadOnly Property CanRead() As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property CanSeek() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property CanWrite() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property Length() As Long
            Get
                Return total
            End Get
        End Property
        Public Overrides Property Position() As Long
            Get
                Return Transferred
            End Get
            Set(ByVal value As Long)
                Throw New NotSupportedException
            End Set
        End Property
        Public Overrides Sub Flush()
        End Sub
        Public Overrides Function Seek(ByVal offset As Long, ByVal origin As SeekOrigin) As Long
            Throw New NotSupportedException
        End Function
        Public Overrides Sub SetLength(ByVal value As Long)
            Throw New NotSupportedException
        End Sub
        Public Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
            Throw New NotSupportedException
        End Sub
    End Class

    Private Sub RaiseProgress(ByVal dst As String, ByVal transferred As Integer, ByVal total As Integer)
        RaiseEvent OnTransferProgress("", dst, transferred, total, "")
    End Sub
End Class

''' <summary>
''' Transfers over the SFTP subsystem.
''' </summary>
Public Class Sftp
    Inherits SshTransferProtocolBase
    Private client As SftpClient

    Public Sub New(ByVal host As String, ByVal user As String)
        MyBase.New(host, user)
    End Sub

    Protected Overrides Sub Connect(ByVal info As ConnectionInfo)
        client = New SftpClient(info)
        client.Connect()
    End Sub

    Protected Overrides Sub Upload(ByVal source As Stream, ByVal remotePath As String)
        client.UploadFile(source, remotePath, True)
    End Sub

    ''' <summary>
    ''' Raises jsch.SftpException with the SFTP status: 2 no such path, 3 permission denied, 4 any
    ''' other failure (such as an existing folder).
    ''' </summary>
    Public Overrides Sub Mkdir(ByVal path As String)
        Try
            client.CreateDirectory(path)
        Catch ex As SftpPathNotFoundException
            Throw New jsch.SftpException(2, ex.Message)
        Catch ex As SftpPermissionDeniedException
            Throw New jsch.SftpException(3, ex.Message)
        Catch ex As SshException
            Throw New jsch.SftpException(4, ex.Message)
        End Try
    End Sub

    Public Overrides Sub Close()
        If client IsNot Nothing Then client.Dispose()
    End Sub
End Class

''' <summary>
''' Transfers by SCP; folders are made by a remote mkdir.
''' </summary>
Public Class Scp
    Inherits SshTransferProtocolBase
    Private client As ScpClient
    Private info As ConnectionInfo

    Public Sub New(ByVal host As String, ByVal user As String)
        MyBase.New(host, user)
    End Sub

    Protected Overrides Sub Connect(ByVal info As ConnectionInfo)
        Me.info = info
        client = New ScpClient(info)
        client.Connect()
    End Sub

    Protected Overrides Sub Upload(ByVal source As Stream, ByVal remotePath As String)
        client.Upload(source, remotePath)
    End Sub

    ''' <summary>
    ''' Raises jsch.SftpException when mkdir fails: id 4 where the folder exists after all, else 2.
    ''' </summary>
    Public Overrides Sub Mkdir(ByVal path As String)
        Dim quoted As String = "'" & path.Replace("'", "'\''") & "'"
        Using ssh As New SshClient(info)
            ssh.Connect()
            Dim cmd As SshCommand = ssh.RunCommand("mkdir " & quoted)
            If cmd.ExitStatus <> 0 Then Throw New jsch.SftpException(If(ssh.RunCommand("test -d " & quoted).ExitStatus = 0, 4, 2), cmd.Error)
        End Using
    End Sub

    Public Overrides Sub Close()
        If client IsNot Nothing Then client.Dispose()
    End Sub
End Class

Namespace jsch
    Public Class SftpException
        Inherits Exception
        ''' <summary>The SFTP status code.</summary>
        Public id As Integer

        Public Sub New(ByVal id As Integer, ByVal message As String)
            MyBase.New(message)
            Me.id = id
        End Sub
    End Class
End Namespace
