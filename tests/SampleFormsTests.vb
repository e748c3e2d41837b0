Imports System.Text.RegularExpressions
Imports System.Threading

''' <summary>
''' Runs several copies of a sample form in one process and checks that they reach each other
''' through the shared objects, which have the same names in every copy.
''' </summary>
Public Class SampleFormsTests

    Private Shared Function Raised(ByVal log As Control) As Integer
        ' Counts the occurrences of "Event raised!" in a log, which is one per event the window
        ' saw.
        Return Regex.Matches(log.Text, "Event raised!").Count
    End Function

    <Fact>
    Public Sub RaiseAndCloseReachEverySharedEventWindow()
        Dim windows As New List(Of Form) From {New VB_SharedEvent_Sample.FMain(), New VB_SharedEvent_Sample.FMain(), New VB_SharedEvent_Sample.FMain()}
        Try
            windows.ForEach(Sub(w) w.Show())
            Dim logs As List(Of Control) = windows.Select(Function(w) FindControl(w, "txtOut")).ToList()
            ' Give each watcher time to wait: a pulse reaches only the threads that wait for it.
            Thread.Sleep(500)

            Click(windows(0), "btnRaise")
            ' A single raise reaches all three windows, including the one that raised it.
            Assert.True(WaitFor(Function() logs.All(Function(l) Raised(l) = 1), pump:=True))

            windows(2).Close()
            ' Closing the third window raises the event once more, so the other two logs reach
            ' two.
            Assert.True(WaitFor(Function() Raised(logs(0)) = 2 AndAlso Raised(logs(1)) = 2, pump:=True))
            ' The short pause and pump let any late event show, so the check that follows confirms
            ' the closed window logged nothing more and none logged a third.
            Thread.Sleep(200)
            Application.DoEvents()
            Assert.Equal({2, 2, 1}, logs.Select(Function(l) Raised(l)).ToArray())
        Finally
            windows.ForEach(Sub(w) w.Close())
        End Try
    End Sub

    <Fact>
    Public Sub SharedMemoryWindowsShareTextAndObject()
        Using first As New VB_SharedMemory_Sample.FMain(), second As New VB_SharedMemory_Sample.FMain()
            first.Show()
            second.Show()
            ' Gives the watchers time to start waiting, because a pulse sent earlier would go
            ' unseen.
            Thread.Sleep(500)

            FindControl(first, "txtSWE").Text = "typed here"
            ' Typing in the first window reaches the second through ValueChanged and BeginInvoke,
            ' which needs the pumped wait.
            Assert.True(WaitFor(Function() FindControl(second, "txtSWE").Text = "typed here", pump:=True))

            FindControl(first, "txtRW").Text = "written"
            Click(first, "btnWrite")
            Click(second, "btnRead")
            Assert.Equal("written", FindControl(second, "txtRW").Text)

            FindControl(second, "txtFName").Text = "kept"
            ' Nothing has been written to the shared object yet, so the read leaves the typed
            ' field as it was.
            Click(second, "btnReadSharedObject")
            Assert.Equal("kept", FindControl(second, "txtFName").Text)

            FindControl(first, "txtFName").Text = "Grace"
            FindControl(first, "txtLName").Text = "Hopper"
            Click(first, "btnWriteSharedObject")
            Click(second, "btnReadSharedObject")
            Assert.Equal("Grace", FindControl(second, "txtFName").Text)
            Assert.Equal("Hopper", FindControl(second, "txtLName").Text)

            ' Closing runs each form's Closing handler, which disposes its shared objects before
            ' Using disposes the forms.
            first.Close()
            second.Close()
        End Using
    End Sub

End Class
