' Hosts a named IPC server in a window that logs each client message, replies to it, and lets the
' user start, stop and broadcast commands. Main opens no window when another process with the same
' name is running. The constructor builds the server, subscribes to ClientDataReceived and starts
' it. Data arrives off the UI thread, so all logging goes through AppendInfo.
Imports System.Windows.Forms
Imports System.Text

Imports OBTARIX.IPC
Imports OBTARIX.IPC.Pipes

Public Class FMain

	<STAThread()> _
	Public Shared Sub Main()
		If PrevInstance() Then
			MessageBox.Show("Server allredy running!")
		Else
			Application.Run(New FMain())
		End If
	End Sub

	Private Shared Function PrevInstance() As Boolean

		' The current process is counted too, so only a count above one means another instance.
		If (System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName).Length > 1) Then
			Return True
		Else
			Return False
		End If

	End Function

	Private Const SERVER_NAME As String = "mytestserver"

	Private WithEvents _server As IPCServer

	Public Sub New()
		'
		' The Me.InitializeComponent call is required for Windows Forms designer support.
		'
		Me._server = Nothing
		' This must run before InternalCreate, because StartServer ends in EnableDisableControls,
		' which touches the buttons.
		Me.InitializeComponent()

		InternalCreate()

	End Sub

	'create objects
	Private Sub InternalCreate()

		_server = New IPCServer(SERVER_NAME)
		AddHandler _server.ClientDataReceived, AddressOf _server_ClientDataReceived

		StartServer()

	End Sub

	'destroy objects
	Private Sub InternalDestroy()


		' The stop runs first, while _server is still set, because StopServer does nothing once it
		' is Nothing.
		StopServer()

		If _server IsNot Nothing Then
			RemoveHandler _server.ClientDataReceived, AddressOf _server_ClientDataReceived
			_server.Dispose()
			_server = Nothing
		End If

	End Sub

	'start server
	Private Sub StartServer()

		Try

			' Only a True result is logged; an exception shows a message box, and the controls are
			' refreshed either way.
			If (_server.Start()) Then
				Me.AppendInfo("IPCServer 'mytestserver' started")
			End If

		Catch ex As Exception
			MessageBox.Show(ex.Message)
		End Try

		EnableDisableControls()

	End Sub


	'stop server
	Private Sub StopServer()

		If _server IsNot Nothing Then

			If (_server.Stop()) Then
				Me.AppendInfo("IPCServer 'mytestserver' stopped")
			End If

			EnableDisableControls()

		End If

	End Sub

	'client data received
	Private Sub _server_ClientDataReceived(ByVal sender As Object, ByRef e As ClientDataReceivedEventArgs)
		Me.AppendInfo("Data received from '" & e.UniqueClientName & "'")
		Me.AppendInfo("    data length: " & e.InBuffer.Length.ToString())
		Me.AppendInfo("    data: '" & Me.BytesToString(e.InBuffer) & "'")

		'post response to client here...
		e.OutBuffer = Me.StringToBytes("* " & e.InBuffer.Length.ToString() & " OK")

	End Sub

	Private Sub AppendInfo(ByVal text As String)
		' Data comes on the pipe threads: the line is added on the form's own thread.
		If txtOut.InvokeRequired Then
			' BeginInvoke queues the call without waiting, so the pipe thread is not blocked; the
			' queued call then passes the check.
			txtOut.BeginInvoke(New MethodInvoker(Sub() AppendInfo(text)))
			Return
		End If
		txtOut.AppendText(text & vbCrLf)
	End Sub

	Private Sub EnableDisableControls()

		' All four controls follow IsWorking, so Start is enabled only while the server is
		' stopped.
		btnStart.Enabled = (Not (_server.IsWorking))
		btnStop.Enabled = (_server.IsWorking)
		btnSendCommand.Enabled = (_server.IsWorking)
		txtCommand.ReadOnly = Not (_server.IsWorking)

	End Sub

	'bytes to string
	Private Function BytesToString(ByVal buffer As Byte()) As String
		If buffer IsNot Nothing Then
			Return System.Text.Encoding.UTF8.GetString(buffer)
		Else
			Return String.Empty
		End If
	End Function


	'string to bytes
	Private Function StringToBytes(ByVal text As String) As Byte()
		' Empty text gives Nothing rather than an empty array, so an empty command sends Nothing
		' to SendToAll.
		If text.Length > 0 Then
			Return System.Text.Encoding.UTF8.GetBytes(text)
		Else
			Return Nothing
		End If
	End Function

	Private Sub btnStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStart.Click
		StartServer()
	End Sub

	Private Sub btnStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStop.Click
		StopServer()
	End Sub

	Private Sub btnSendCommand_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSendCommand.Click
		_server.SendToAll(StringToBytes(txtCommand.Text))
	End Sub


	Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
		Application.Exit()

	End Sub
End Class
