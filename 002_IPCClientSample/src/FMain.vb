' A Windows Forms client that connects to a named server through IPCClient, sends the command
' box's text as UTF-8 bytes and logs both the reply and any data the server pushes. Construction
' creates the client, subscribes to ServerDataReceived and connects at once. The buttons then
' drive Connect, Disconnect and Send on that shared client, and each connect or disconnect
' re-reads IsConnected to set which controls are usable.
Option Strict On
Option Explicit On

Imports System
Imports System.Windows.Forms
Imports OBTARIX.IPC

Public Class FMain

    Private Const CLIENT_NAME As String = "mytestclient"
    Private Const SERVER_NAME As String = "mytestserver"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InternalCreate()
    End Sub

    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New FMain())
    End Sub

    ''' <summary>
    ''' Created once in InternalCreate; the other methods use it without a null check, so it must be
    ''' set before any button is clicked.
    ''' </summary>
    Private WithEvents _client As IPCClient = Nothing

    Private Sub InternalCreate()
        _client = New IPCClient(CLIENT_NAME, SERVER_NAME)

        AddHandler _client.ServerDataReceived, AddressOf _client_ServerDataReceived

        Connect()
    End Sub

    Private Sub InternalDestroy()
        ' The form can be disposed twice (Application.Exit closes it, then disposes it).
        If _client Is Nothing Then Return
        Disconnect()

        If Not (_client Is Nothing) Then
            _client.Dispose()
            _client = Nothing
        End If
    End Sub

    Private Sub Connect()

        Try
            If (_client.Connect()) Then
                AppendInfo("Client is connected to server!")
            End If
        Catch ex As CannotConnectToIPCServerException
            MessageBox.Show(ex.Message)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        ' Runs whether or not the attempt succeeded, so a failed connection leaves Connect enabled
        ' for a retry.
        Me.EnableDisableControls()
    End Sub

    Private Sub Disconnect()
        If (_client.Disconnect()) Then
            AppendInfo("Client is disconnected to server!")
        End If

        Me.EnableDisableControls()
    End Sub

    ''' <summary>
    ''' Raised on a pipe thread, so it logs only through AppendInfo, which moves the work to the
    ''' form's thread.
    ''' </summary>
    Private Sub _client_ServerDataReceived(ByVal sender As Object, ByRef e As OBTARIX.IPC.Pipes.PipeDataEventArgs)
        Me.AppendInfo("Data received from server")
        Me.AppendInfo("  data length: " + (e.InBuffer.Length.ToString()))
        Me.AppendInfo("  data: '" + (Me.BytesToString(e.InBuffer)) + "'")
    End Sub

    Private Sub AppendInfo(ByVal text As String)
        ' Data comes on the pipe threads: the line is added on the form's own thread.
        If txtOut.InvokeRequired Then
            ' The re-entered call runs on the form's thread, where InvokeRequired is false;
            ' BeginInvoke does not block the pipe thread.
            txtOut.BeginInvoke(New MethodInvoker(Sub() AppendInfo(text)))
            Return
        End If
        txtOut.AppendText(text + vbCrLf)
    End Sub

    Private Sub EnableDisableControls()
        Me.btnConnect.Enabled = Not (Me._client.IsConnected)
        Me.btnDisconnect.Enabled = Me._client.IsConnected
        Me.btnSendCommand.Enabled = Me._client.IsConnected
        Me.txtCommand.ReadOnly = Not (Me._client.IsConnected)
    End Sub

    ''' <summary>
    ''' A Nothing buffer yields an empty string, and bytes 72, 105 decode to "Hi".
    ''' </summary>
    Private Function BytesToString(ByVal buffer As Byte()) As String
        If Not (buffer Is Nothing) Then
            Return System.Text.Encoding.UTF8.GetString(buffer)
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' An empty command gives Nothing rather than an empty array, and that is what Send receives.
    ''' </summary>
    Private Function StringToBytes(ByVal text As String) As Byte()
        If (text.Length > 0) Then
            Return System.Text.Encoding.UTF8.GetBytes(text)
        End If

        Return Nothing
    End Function


    Private Sub btnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnect.Click
        Me.Connect()
    End Sub

    Private Sub btnDisconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisconnect.Click
        Me.Disconnect()
    End Sub

    Private Sub btnSendCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendCommand.Click
        Dim outBuffer As Byte() = _client.Send(Me.StringToBytes(txtCommand.Text))

        AppendInfo("Server returned: " + (Me.BytesToString(outBuffer)))
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Application.Exit()
    End Sub

End Class
