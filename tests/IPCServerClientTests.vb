Imports System.Collections.Concurrent
Imports System.Text
Imports System.Threading
Imports OBTARIX.IPC
Imports OBTARIX.IPC.Pipes

''' <summary>
''' Each test gets a fresh server under a unique name; xUnit calls Dispose after each test, which
''' disconnects and disposes every client made through Connected and then the server.
''' </summary>
Public Class IPCServerClientTests
    Implements IDisposable

    Private ReadOnly _server As New IPCServer(Unique("server"))
    Private ReadOnly _clients As New List(Of IPCClient)
    ''' <summary>
    ''' Filled by the handlers on the pipes' own threads and emptied by Take, so the test thread can
    ''' wait for data that arrives asynchronously.
    ''' </summary>
    Private ReadOnly _fromClients As New BlockingCollection(Of String)
    Private ReadOnly _fromServer As New BlockingCollection(Of String)

    ''' <summary>
    ''' Records "client name|unique name|text" and sets the reply to "* n OK", where n is the number
    ''' of bytes received, not characters.
    ''' </summary>
    Private Sub OnClientData(ByVal sender As Object, ByRef e As ClientDataReceivedEventArgs)
        _fromClients.Add(e.ClientName & "|" & e.UniqueClientName & "|" & Encoding.UTF8.GetString(e.InBuffer))
        e.OutBuffer = Encoding.UTF8.GetBytes("* " & e.InBuffer.Length & " OK")
    End Sub

    Private Sub OnServerData(ByVal sender As Object, ByRef e As PipeDataEventArgs)
        ' The sender is the IPCClient that received the data, which tells the broadcast test which
        ' client got each message.
        _fromServer.Add(CType(sender, IPCClient).ClientName & "|" & Encoding.UTF8.GetString(e.InBuffer))
    End Sub

    Private Function Connected(ByVal name As String) As IPCClient
        Dim client As New IPCClient(name, _server.ServerName)
        AddHandler client.ServerDataReceived, AddressOf OnServerData
        _clients.Add(client)
        ' The client is listed for cleanup before Connect is asserted, so Dispose still
        ' disconnects it when the assertion fails.
        Assert.True(client.Connect())
        Return client
    End Function

    Private Function SendText(ByVal client As IPCClient, ByVal text As String) As String
        Return Encoding.UTF8.GetString(client.Send(Encoding.UTF8.GetBytes(text)))
    End Function

    Private Shared Function Take(ByVal queue As BlockingCollection(Of String)) As String
        Dim item As String = Nothing
        ' Waits up to 10000 ms, so a message that never arrives fails the test instead of blocking
        ' it.
        Assert.True(queue.TryTake(item, 10000), "nothing arrived")
        Return item
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each client As IPCClient In _clients
            client.Disconnect()
            client.Dispose()
        Next
        _server.Dispose()
    End Sub

    <Fact>
    Public Sub ClientSendsAndGetsTheServersReply()
        AddHandler _server.ClientDataReceived, AddressOf OnClientData
        Assert.True(_server.Start())
        Dim client As IPCClient = Connected("alpha")

        ' "héllo!" is six characters but seven UTF-8 bytes, since é takes two, hence "* 7 OK".
        Assert.Equal("* 7 OK", SendText(client, "héllo!"))
        Assert.Equal("alpha|" & client.UniqueClientName & "|héllo!", Take(_fromClients))
    End Sub

    <Fact>
    Public Sub ServerReachesOneClientByNameAndAllClientsTogether()
        AddHandler _server.ClientDataReceived, AddressOf OnClientData
        _server.Start()
        Dim first As IPCClient = Connected("first")
        Dim second As IPCClient = Connected("second")
        SendText(first, "a")
        SendText(second, "b")

        _server.Send(second.UniqueClientName, Encoding.UTF8.GetBytes("only you"))
        Assert.Equal("second|only you", Take(_fromServer))

        _server.SendToAll(Encoding.UTF8.GetBytes("everybody"))
        ' The two clients may receive the broadcast in either order, so the results are sorted
        ' before comparing.
        Dim got As New List(Of String) From {Take(_fromServer), Take(_fromServer)}
        got.Sort()
        Assert.Equal({"first|everybody", "second|everybody"}, got)
        ' An empty queue after two takes shows that each client received the broadcast exactly
        ' once.
        Assert.Equal(0, _fromServer.Count)
    End Sub

    <Fact>
    Public Sub ClientsRegisterWhileTheServerSendsToAll()
        _server.Start()
        Dim done As New ManualResetEventSlim(False), failure As Exception = Nothing
        ' Any exception from the send loop is stored for the assert at the end, because an
        ' exception on another thread would not fail the test by itself.
        Dim sending As New Thread(Sub()
                                      Try
                                          Do Until done.IsSet
                                              _server.SendToAll(New Byte() {})
                                          Loop
                                      Catch ex As Exception
                                          failure = ex
                                      End Try
                                  End Sub)
        sending.Start()

        For i As Integer = 1 To 5
            Connected("many" & i)
        Next
        done.Set()
        sending.Join()

        Assert.Null(failure)
    End Sub

    <Fact>
    Public Sub ClientAndServerReconnectAfterDisconnectAndRestart()
        AddHandler _server.ClientDataReceived, AddressOf OnClientData
        _server.Start()
        Dim client As IPCClient = Connected("gamma")

        ' Disconnect returns True and IsConnected turns False, and the same instance can then
        ' connect again.
        Assert.True(client.Disconnect())
        Assert.False(client.IsConnected)
        Assert.True(client.Connect())
        Assert.Equal("* 3 OK", SendText(client, "one"))

        Assert.True(_server.Stop())
        Assert.True(_server.Start())
        ' After the server restarts, the client disconnects and connects again before it sends.
        client.Disconnect()
        client.Connect()
        Assert.Equal("* 3 OK", SendText(client, "two"))
    End Sub

    <Fact>
    Public Sub ConnectWithNoServerThrows()
        Dim client As New IPCClient("lonely", Unique("noserver"))

        Dim ex As CannotConnectToIPCServerException = Assert.Throws(Of CannotConnectToIPCServerException)(Function() client.Connect())
        ' The expected text matches the library's message exactly, spelling included.
        Assert.Equal("IPCServer '" & client.ServerName & "' not avaiable!", ex.Message)
        Assert.False(client.IsConnected)
    End Sub

    <Fact>
    Public Sub RegistrationThatIsNotCommandAndNameGetsBad()
        _server.Start()

        ' A bare PipeSender skips IPCClient and sends this registration text straight to the
        ' server's pipe, and the server answers "*BAD".
        Dim answer As Byte() = New PipeSender(_server.ServerName).Send(Encoding.UTF8.GetBytes("REG:a:b"))

        Assert.Equal("*BAD", Encoding.UTF8.GetString(answer))
    End Sub

End Class
