''' <summary>
''' A launcher form for the sample programs. Each button handler passes a path relative to the
''' application's startup folder to a shared helper, which starts it through the shell: executables
''' run, and solution files open in whatever program is associated with them. The link labels pass
''' their targets unchanged to a second helper. Both helpers catch launch errors and only show a
''' message box, so no handler ever sees an exception.
''' </summary>
Public Class FMain

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " PRIVATE FUNCTIONS "
    ''' <summary>
    ''' Joins the startup folder and the relative name with a backslash; for example, a startup
    ''' folder of C:\App and "bin\X.exe" give "C:\App\bin\X.exe". A name that begins with a
    ''' separator would produce a doubled backslash.
    ''' </summary>
    Private Function CombinePath(ByVal strFileName As String) As String
        Return System.Windows.Forms.Application.StartupPath + "\" + strFileName
    End Function

    ''' <summary>
    ''' Any exception from Process.Start is reported as a missing file, whatever its real cause, and
    ''' the caller carries on normally.
    ''' </summary>
    Private Sub StartProcess(ByVal filename As String)
        Try
            Diagnostics.Process.Start(CombinePath(filename))
        Catch eX As Exception
            MsgBox("Missing sample file!")
        End Try

    End Sub

    ''' <summary>
    ''' Unlike StartProcess, this uses the argument exactly as given, so it suits web and mail
    ''' targets that the shell resolves through registered handlers. The error box names the target
    ''' that failed.
    ''' </summary>
    Private Sub StartProcessA(ByVal fpath As String)
        Try
            Diagnostics.Process.Start(fpath)
        Catch eX As Exception
            MessageBox.Show("Error trying to start: " + fpath, "HS.IPC", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub btn_Run_IPCServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Run_IPCServer.Click
        StartProcess("bin\IPC_Server_Sample.exe")
    End Sub

    Private Sub btn_Run_IPCClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Run_IPCClient.Click
        StartProcess("bin\IPC_Client_Sample.exe")
    End Sub

    ''' <summary>
    ''' This opens a solution file instead of running a program, so it depends on the shell's file
    ''' association for .sln files.
    ''' </summary>
    Private Sub btn_View_CS_IPCClientServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_View_CS_IPCClientServer.Click
        StartProcess("CS_IPC_Client-Server_Sample\CS_IPC_Client-Server_Sample.sln")
    End Sub

    Private Sub btn_View_VB_IPCClientServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_View_VB_IPCClientServer.Click
        StartProcess("VB_IPC_Client-Server_Sample\VB_IPC_Client-Server_Sample.sln")
    End Sub

    Private Sub btn_Run_SharedMemory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Run_SharedMemory.Click
        StartProcess("bin\SharedMemory_Sample.exe")
    End Sub

    Private Sub btn_View_CS_SharedMemory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_View_CS_SharedMemory.Click
        StartProcess("CS_SharedMemory_Sample\CS_SharedMemory_Sample.sln")
    End Sub

    Private Sub btn_View_VB_SharedMemory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_View_VB_SharedMemory.Click
        StartProcess("VB_SharedMemory_Sample\VB_SharedMemory_Sample.sln")
    End Sub

    Private Sub btn_Run_SharedEvent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Run_SharedEvent.Click
        StartProcess("bin\SharedEvent_Sample.exe")
    End Sub

    Private Sub btn_View_CS_SharedEvent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_View_CS_SharedEvent.Click
        StartProcess("CS_SharedEvent_Sample\CS_SharedEvent_Sample.sln")
    End Sub

    Private Sub btn_View_VB_SharedEvent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_View_VB_SharedEvent.Click
        StartProcess("VB_SharedEvent_Sample\VB_SharedEvent_Sample.sln")
    End Sub
#End Region

    ''' <summary>
    ''' Each link handler hands a fixed target to StartProcessA and ignores which part of the label
    ''' was clicked.
    ''' </summary>
    Private Sub llPurchase_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llPurchase.LinkClicked
        StartProcessA("http://www.ipc-vendor.example/purchase.aspx")
    End Sub

    Private Sub llHSWeb_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llHSWeb.LinkClicked
        StartProcessA("http://www.ipc-vendor.example")
    End Sub

    Private Sub llInfoMail_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llInfoMail.LinkClicked
        StartProcessA("mailto:info@ipc-vendor.example")
    End Sub

    Private Sub llSupportMail_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llSupportMail.LinkClicked
        StartProcessA("mailto:support@ipc-vendor.example")
    End Sub

End Class
