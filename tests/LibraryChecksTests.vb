Imports OBTARIX.IPC
Imports OBTARIX.IPC.SharedMemory

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Checks that bad constructor arguments and a send made before connecting throw plain Exceptions
''' with exactly these messages. Assert.Throws(Of Exception) matches only that exact type.
''' </summary>
Public Class LibraryChecksTests

    <Fact>
    Public Sub ArgumentsAreRefusedBeforeAnyWindowsCall()
        Assert.Equal("sharename is empty!", Assert.Throws(Of Exception)(Function() New SharedString("  ", 16)).Message)
        Assert.Equal("buffersize cant be less then 1!", Assert.Throws(Of Exception)(Function() New SharedString("size", 0)).Message)
        Assert.Equal("semaphorescount cant be less then 1!", Assert.Throws(Of Exception)(Function() New SharedString("count", 16, 0)).Message)

        Using client As New IPCClient("checkclient", "checkserver")
            Assert.Equal("Not connected to IPCServer", Assert.Throws(Of Exception)(Function() client.Send(New Byte() {1})).Message)
        End Using
    End Sub

End Class
