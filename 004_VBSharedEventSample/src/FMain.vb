Imports OBTARIX.IPC.Signals

Public Class FMain

#Region " Members "

    ''' <summary>
    ''' Other processes must open this same name to share the event.
    ''' </summary>
    Private _shevent As New OBTARIX.IPC.Signals.SharedEvent("test_shared_event", True)

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub 'New

#End Region

#Region " Entry point "

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the UI thread.
    ''' </summary>
    <STAThread()> Shared Sub Main()
        Application.Run(New FMain)
    End Sub 'Main

#End Region

#Region " Form Handlers "

    Private Sub FMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Subscribed in Load, so events signalled before the form loads are not logged.
        AddHandler _shevent.EventRaised, AddressOf _shevent_EventRaised
    End Sub 'FMain_Load

    ''' <summary>
    ''' The Nothing check lets a repeated Closing pass skip a second Dispose.
    ''' </summary>
    Private Sub FMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If _shevent IsNot Nothing Then
            _shevent.Dispose()
            _shevent = Nothing
        End If
    End Sub 'FMain_Closing

#End Region

#Region " Handlers "

    Private Sub btnRaise_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRaise.Click
        _shevent.RaiseEvent()
    End Sub

    Private Sub _shevent_EventRaised(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Raised on the event's watcher thread: the line is added on the form's own thread.
        Me.BeginInvoke(New MethodInvoker(Sub() AppendInfo("Event raised!")))
    End Sub

#End Region

#Region " Privates "

    Private Sub AppendInfo(ByVal text As String)
        txtOut.AppendText(text & vbCrLf)
    End Sub 'AppendInfo
#End Region

End Class 'FMain
