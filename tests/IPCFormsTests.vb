''' <summary>
''' Drives a server window and a client window of the pipe samples through their buttons and text
''' boxes, and checks each step by reading the windows' txtOut logs. The assertions right after Show
''' expect the server to have started and the client to have connected during Show, so the server is
''' shown first. The same pair then disconnects, the server stops and starts again, and the client
''' reconnects and sends once more.
''' </summary>
Public Class IPCFormsTests

    <Fact>
    Public Sub ServerAndClientWindowsTalkThroughTheirButtons()
        Using server As New IPC_Server_Sample.FMain(), client As New IPC_Client_Sample.FMain()
            server.Show()
            client.Show()
            Dim serverOut As Control = FindControl(server, "txtOut")
            Dim clientOut As Control = FindControl(client, "txtOut")
            Assert.Contains("IPCServer 'mytestserver' started", serverOut.Text)
            Assert.Contains("Client is connected to server!", clientOut.Text)

            FindControl(client, "txtCommand").Text = "hello"
            Click(client, "btnSendCommand")
            ' The reply comes back from the send itself, so the client's log holds it at once; the
            ' server's log line appears only after form messages are pumped.
            Assert.Contains("Server returned: * 5 OK", clientOut.Text)
            Assert.True(WaitFor(Function() serverOut.Text.Contains("data: 'hello'"), pump:=True))
            Assert.Matches("Data received from 'mytestclient_\d+'\s+data length: 5\s+data: 'hello'", serverOut.Text)

            FindControl(server, "txtCommand").Text = "to all"
            Click(server, "btnSendCommand")
            Assert.True(WaitFor(Function() clientOut.Text.Contains("data: 'to all'"), pump:=True))

            Click(client, "btnDisconnect")
            Assert.Contains("Client is disconnected to server!", clientOut.Text)
            Click(server, "btnStop")
            Assert.Contains("IPCServer 'mytestserver' stopped", serverOut.Text)
            Click(server, "btnStart")
            Click(client, "btnConnect")
            FindControl(client, "txtCommand").Text = "again"
            Click(client, "btnSendCommand")
            ' EndsWith checks that the newest line in the log is the reply to the send made after
            ' reconnecting, not the earlier reply.
            Assert.EndsWith("Server returned: * 5 OK" & vbCrLf, clientOut.Text)
        End Using
    End Sub

End Class
