Imports System.IO

''' <summary>
''' Checks that a launcher button starts a sample process, finding that process by reading command
''' lines from /proc, so the test needs a Linux /proc file system.
''' </summary>
Public Class LauncherTests

    Private Shared Function CommandLine(ByVal process As Process) As String
        Try
            ' cmdline separates arguments with NUL characters; these become spaces, and
            ' backslashes become slashes, so a path matches the slash-separated exe path.
            Return File.ReadAllText("/proc/" & process.Id & "/cmdline").Replace(ChrW(0), " "c).Replace("\"c, "/"c)
        Catch ex As IOException
            Return String.Empty
        End Try
    End Function

    Private Shared Function SampleProcesses(ByVal exe As String) As List(Of Process)
        Return Process.GetProcesses().Where(Function(p) CommandLine(p).Contains(exe)).ToList()
    End Function

    <Fact>
    Public Sub RunButtonStartsTheSampleFromBinBesideTheLauncher()
        Dim exe As String = Application.StartupPath & "/bin/SharedEvent_Sample.exe"
        ' Ids of copies already running are kept, so only a process started by the click counts.
        Dim before As List(Of Integer) = SampleProcesses(exe).Select(Function(p) p.Id).ToList()
        ' As the README's start command does: the samples find the library through MONO_PATH.
        Environment.SetEnvironmentVariable("MONO_PATH", Application.StartupPath & "/bin")

        Using launcher As New IPCSamples.FMain()
            launcher.Show()
            ' PerformClick does nothing on a button that isn't visible, so the tab holding the
            ' button is selected first.
            CType(FindControl(launcher, "TabControl1"), TabControl).SelectedIndex = 2
            Click(launcher, "btn_Run_SharedEvent")
        End Using

        Dim started As Process = Nothing
        Assert.True(WaitFor(Function()
                                started = SampleProcesses(exe).FirstOrDefault(Function(p) Not before.Contains(p.Id))
                                Return started IsNot Nothing
                            End Function))
        Try
            ' The sample must still be running after two seconds; it is then killed in Finally so
            ' it does not outlive the test.
            Assert.False(started.WaitForExit(2000), "the sample ended at its start")
        Finally
            started.Kill()
            started.WaitForExit()
        End Try
    End Sub

End Class
