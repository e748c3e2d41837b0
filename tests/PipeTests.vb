Imports System.Collections.Concurrent
Imports System.Text
Imports System.Threading
Imports OBTARIX.IPC.Pipes

''' <summary>
''' Each test starts a PipeReceiver on a unique pipe name with one of the handlers below and sends
''' to it through a PipeSender.
''' </summary>
Public Class PipeTests

    Private ReadOnly _received As New BlockingCollection(Of String)
    Private ReadOnly _release As New ManualResetEventSlim(False)

    ''' <summary>
    ''' Whatever the handler puts in OutBuffer is what the sender receives as the reply.
    ''' </summary>
    Private Sub Reply(ByVal sender As Object, ByRef e As PipeDataEventArgs)
        e.OutBuffer = Encoding.UTF8.GetBytes("re: " & Encoding.UTF8.GetString(e.InBuffer))
    End Sub

    Private Sub ReplyLong(ByVal sender As Object, ByRef e As PipeDataEventArgs)
        ' 64 zero bytes, longer than the 8-byte buffer the sender is given in the long-reply test.
        e.OutBuffer = New Byte(63) {}
    End Sub

    Private Sub CollectWhenReleased(ByVal sender As Object, ByRef e As PipeDataEventArgs)
        ' Holds the handler for up to 10 s until the test releases it, so a sender that waited for
        ' a reply would block.
        _release.Wait(10000)
        _received.Add(Encoding.UTF8.GetString(e.InBuffer))
    End Sub

    <Fact>
    Public Sub SenderGetsTheReceiversReply()
        Using receiver As New PipeReceiver(Unique("pipe"))
            AddHandler receiver.DataReceived, AddressOf Reply
            receiver.Start()

            Dim answer As Byte() = New PipeSender(receiver.PipeName).Send(Encoding.UTF8.GetBytes("ping é"))

            Assert.Equal("re: ping é", Encoding.UTF8.GetString(answer))
        End Using
    End Sub

    <Fact>
    Public Sub ReplyLongerThanTheSendersBufferEndsTheSendWithNothing()
        Using receiver As New PipeReceiver(Unique("long"))
            AddHandler receiver.DataReceived, AddressOf ReplyLong
            receiver.Start()

            ' Run as a task, so a send that never returns fails the 20 s wait instead of hanging
            ' the test.
            Dim send As Task(Of Byte()) = Task.Run(Function() New PipeSender(receiver.PipeName, 8).Send(Encoding.UTF8.GetBytes("ping")))

            Assert.True(send.Wait(20000), "the send kept trying")
            ' The send returns Nothing instead of a cut-short reply.
            Assert.Null(send.Result)
        End Using
    End Sub

    <Fact>
    Public Sub OneWaySenderDeliversWithoutWaitingForTheReply()
        Using receiver As New PipeReceiver(Unique("oneway"))
            AddHandler receiver.DataReceived, AddressOf CollectWhenReleased
            receiver.Start()
            Dim sender As New PipeSender(receiver.PipeName) With {.OneWay = True}

            ' The receiver holds the message until released, so a waiting sender would block here.
            Assert.Null(sender.Send(Encoding.UTF8.GetBytes("one way")))
            ' The handler is released only after Send has returned, which shows that the send did
            ' not wait for it.
            _release.Set()

            Dim text As String = Nothing
            Assert.True(_received.TryTake(text, 10000))
            Assert.Equal("one way", text)
        End Using
    End Sub

End Class
