Imports OBTARIX.IPC.Pipes

Public Class IPCServer
    Implements IDisposable

    Public Event ClientDataReceived As ClientDataReceivedHandler

    ''' <summary>
    ''' Name of the pipe that clients register on; IPCClient.Connect and Disconnect send their REG
    ''' and UNREG messages to a pipe with this name.
    ''' </summary>
    Private _servername As String = String.Empty
    Private _isdestroyed As Boolean = False
    Private _isworking As Boolean = False
    ''' <summary>
    ''' Registered sessions. It stays Nothing until Start runs, which is why Send and SendToAll test
    ''' it first. It is also the lock object for every read and change of the list.
    ''' </summary>
    Private _clientlist As ArrayList = Nothing

    Public Sub New(ByVal servername As String)
        Me._servername = servername
    End Sub

    Private WithEvents _pipesrvreg As PipeReceiver

    Public Sub Dispose() Implements System.IDisposable.Dispose
        InternalDestroy()
    End Sub

    ''' <summary>
    ''' Runs at most once per Start. Stop runs first so that client sessions are released before the
    ''' registration pipe is disposed. Any exception is swallowed, and the object is still marked
    ''' destroyed.
    ''' </summary>
    Private Sub InternalDestroy()
        If Not Me._isdestroyed Then
            Try
                [Stop]()
                If Me._pipesrvreg IsNot Nothing Then
                    Me._pipesrvreg.Dispose()
                    Me._pipesrvreg = Nothing
                End If
            Catch ex As Exception
            Finally
                Me._isdestroyed = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Calling Start again while working returns True and creates nothing new. Otherwise a failure
    ''' to build the registration pipe is wrapped in a plain Exception, and the result is whatever
    ''' PipeReceiver.Start reports.
    ''' </summary>
    Public Function Start() As Boolean

        If Me._isworking Then Return True

        Try
            Me._pipesrvreg = New PipeReceiver(Me._servername,
                                                PipeReceiver.DEF_OPEN_MODE,
                                                PipeReceiver.DEF_PIPE_MODE,
                                                255,
                                                2048,
                                                2048,
                                                30000)
        Catch ex As Exception
            Throw New Exception("Cannot start server!", ex)
        End Try

        ' A fresh list on each start, so sessions from an earlier run are not kept.
        Me._clientlist = New ArrayList

        Me._isworking = _pipesrvreg.Start()
        ' Cleared so that a later Dispose or Stop tears down this new pipe, even after an earlier
        ' teardown.
        Me._isdestroyed = False

        Return Me._isworking

    End Function

    ''' <summary>
    ''' Returns True once the server is no longer working. _isworking stays True if the pipe's own
    ''' Stop reports failure.
    ''' </summary>
    Public Function [Stop]() As Boolean
        If Me._isworking Then
            Me._isworking = Not _pipesrvreg.Stop()

            For Each sess As IPCClientSession In Me._clientlist
                sess.Dispose()
            Next

            ' Inside InternalDestroy, the nested Stop call finds _isworking already False and
            ' returns at once. Then the pipe is disposed.
            InternalDestroy()

        End If
        Return Not Me._isworking
    End Function

    ''' <summary>
    ''' Handles one registration message of the form COMMAND:name. For example, "REG:app_12345678"
    ''' gives the command REG and the name app_12345678, while "a:b:c" or "REG" gets the reply *BAD.
    ''' </summary>
    Private Sub _pipesrvreg_DataReceived(ByVal sender As Object, ByRef e As OBTARIX.IPC.Pipes.PipeDataEventArgs) Handles _pipesrvreg.DataReceived

        Dim commandstring As String = OBTARIX.IPC.Helper.UTF8BytesToString(e.InBuffer)

        Dim commands As String()
        commands = commandstring.Split(New Char() {":"c})

        If commands.Length <> 2 Then
            e.OutBuffer = OBTARIX.IPC.Helper.UTF8StringToBytes("*BAD")
            Exit Sub
        End If

        Dim command As String = commands(0)
        Dim clientname As String = commands(1)

        ' An empty name, as in "REG:", does nothing and sets no reply.
        If clientname.Length > 0 Then

            Dim sess As IPCClientSession = Nothing

            SyncLock Me._clientlist
                ' Names are matched case-insensitively through ToLower, so "App_1" and "app_1"
                ' count as the same client.
                For Each asess As IPCClientSession In Me._clientlist
                    If asess.ClientName.ToLower = clientname.ToLower Then
                        sess = asess
                        Exit For
                    End If
                Next
            End SyncLock

            ' Any existing session with this name is disposed and removed before the command is
            ' looked at. So REG replaces an old session, and any other command, such as UNREG,
            ' only removes it and leaves OutBuffer unset.
            If sess IsNot Nothing Then
                sess.Dispose()
                SyncLock Me._clientlist
                    Me._clientlist.Remove(sess)
                End SyncLock
                sess = Nothing
            End If

            If command.ToUpper = "REG" Then
                Dim cliclient As New IPCClientSession(clientname)
                AddHandler cliclient.ClientDataReceived, AddressOf OnClientDataReceived

                ' Session pipes are opened on their own thread. The session goes into the list
                ' straight away, so until StartSession has built its sender, Send to that client
                ' returns Nothing.
                Dim cliclientthr As New Threading.Thread(AddressOf cliclient.StartSession)
                cliclientthr.Start()

                SyncLock Me._clientlist
                    Me._clientlist.Add(cliclient)
                End SyncLock

                e.OutBuffer = OBTARIX.IPC.Helper.UTF8StringToBytes("*OK")
            End If

        End If

    End Sub

    ''' <summary>
    ''' Passes a session's event on with this server as the sender. The same args object is
    ''' forwarded, so a reply a handler writes to its OutBuffer goes back to that client.
    ''' </summary>
    Private Sub OnClientDataReceived(ByVal sender As Object, ByRef e As ClientDataReceivedEventArgs)
        RaiseEvent ClientDataReceived(Me, e)
    End Sub

    ''' <summary>
    ''' Sends to the first session whose name matches case-insensitively and returns that client's
    ''' reply. It returns Nothing if the server was never started or no name matches. The list lock
    ''' is held for the whole send, so registrations wait until it finishes.
    ''' </summary>
    Public Function Send(ByVal clientname As String, ByVal buffer() As Byte) As Byte()
        If Me._clientlist Is Nothing Then Return Nothing

        SyncLock Me._clientlist
            For Each sess As IPCClientSession In Me._clientlist
                If sess.ClientName.ToLower = clientname.ToLower Then
                    Return sess.Send(buffer)
                End If
            Next
        End SyncLock
        Return Nothing
    End Function

    ''' <summary>
    ''' Sends to each session in turn while holding the list lock, and ignores their replies.
    ''' </summary>
    Public Sub SendToAll(ByVal buffer() As Byte)
        If Me._clientlist Is Nothing Then Return

        SyncLock Me._clientlist
            For Each sess As IPCClientSession In Me._clientlist
                sess.Send(buffer)
            Next
        End SyncLock
    End Sub

    Public ReadOnly Property ServerName() As String
        Get
            Return Me._servername
        End Get
    End Property

    Public ReadOnly Property IsWorking() As Boolean
        Get
            Return Me._isworking
        End Get
    End Property
End Class

''' <summary>
''' The server-side end of one client. It listens on "&lt;name&gt;_snd" and sends to
''' "&lt;name&gt;_rcv", the reverse of the pipe names IPCClient uses for the same unique name.
''' </summary>
Class IPCClientSession
    Implements IDisposable

    Public Event ClientDataReceived As ClientDataReceivedHandler

    Private _clientname As String = String.Empty
    Private _isdestroyed As Boolean = False

    Public Sub New(ByVal clientname As String)
        Me._clientname = clientname
    End Sub

    ''' <summary>
    ''' Exceptions are swallowed, so a failed pipe just leaves _receiver or _sender as Nothing. Send
    ''' then returns Nothing.
    ''' </summary>
    Friend Sub StartSession()
        Try
            _receiver = New PipeReceiver(ClientName & "_snd",
                                         PipeReceiver.DEF_OPEN_MODE,
                                         PipeReceiver.DEF_PIPE_MODE,
                                         255,
                                         2048,
                                         2048,
                                         30000)
            _receiver.Start()
        Catch ex As Exception
        End Try

        Try
            Me._sender = New PipeSender(ClientName & "_rcv", 2048, 5000, 3)
            Me._sender.OneWay = True
        Catch ex As Exception

        End Try
    End Sub

    Private WithEvents _receiver As PipeReceiver

    Private _sender As PipeSender = Nothing

    Public Sub Dispose() Implements System.IDisposable.Dispose
        InternalDestroy()
    End Sub

    ''' <summary>
    ''' The sender is only dropped; the receiver is disposed. Later calls do nothing once
    ''' _isdestroyed is set.
    ''' </summary>
    Private Sub InternalDestroy()
        If Not Me._isdestroyed Then
            Try
                If Me._sender IsNot Nothing Then

                    Me._sender = Nothing
                End If

                If Me._receiver IsNot Nothing Then
                    Me._receiver.Dispose()
                    Me._receiver = Nothing
                End If
            Catch ex As Exception
            Finally
                Me._isdestroyed = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Recovers the short client name by cutting at the last underscore. For example,
    ''' "app_12345678" becomes "app", while the full name travels as UniqueClientName. Whatever
    ''' OutBuffer the handlers set becomes the reply sent back to the client.
    ''' </summary>
    Private Sub _receiver_DataReceived(ByVal sender As Object, ByRef e As OBTARIX.IPC.Pipes.PipeDataEventArgs) Handles _receiver.DataReceived
        Dim pos As Integer = Me._clientname.LastIndexOf("_")
        Dim shortname As String = Me._clientname.Substring(0, pos)
        Dim evrcv As New ClientDataReceivedEventArgs(shortname, e.InBuffer)
        evrcv.UniqueClientName = Me._clientname

        RaiseEvent ClientDataReceived(Me, evrcv)

        e.OutBuffer = evrcv.OutBuffer

    End Sub

    Public Function Send(ByVal buffer() As Byte) As Byte()
        If _sender Is Nothing Then Return Nothing
        Return _sender.Send(buffer)
    End Function

    Public ReadOnly Property ClientName() As String
        Get
            Return Me._clientname
        End Get
    End Property

End Class

''' <summary>
''' The client side. It registers a unique name with the server, then talks over its own pair of
''' pipes.
''' </summary>
Public Class IPCClient
    Implements IDisposable
    Public Event ServerDataReceived As PipeDataReceivedHandler

    Private _shortclientname As String = String.Empty
    Private _clientname As String = String.Empty
    Private _servername As String = String.Empty
    Private _isdestroyed As Boolean = False
    Private _pipeclireg As PipeSender = Nothing
    Private WithEvents _receiver As PipeReceiver = Nothing
    Private _sender As PipeSender = Nothing
    Private _isconnected As Boolean = False

    Public Sub New(ByVal clientname As String, ByVal servername As String)
        Me._shortclientname = clientname
        ' A unique name is made by appending the tick count without its first ten digits. For
        ' example, an 18-digit tick count leaves an 8-digit suffix, giving "app_12345678".
        Me._clientname = clientname & "_" & DateTime.Now.Ticks.ToString.Substring(10)
        Me._servername = servername
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        InternalDestroy()
    End Sub

    ''' <summary>
    ''' Disposes the receiving pipe and drops the sender. Any exception is swallowed.
    ''' </summary>
    Private Sub InternalDestroy()
        If Not Me._isdestroyed Then
            Try
                If Me._receiver IsNot Nothing Then
                    Me._receiver.Dispose()
                    Me._receiver = Nothing
                End If
                Me._sender = Nothing
            Catch ex As Exception
            Finally
                Me._isdestroyed = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' A one-off sender carries "REG:&lt;unique name&gt;" to the server pipe. Only the reply *OK
    ''' leads on to opening the client's pipes. Any other reply raises
    ''' CannotConnectToIPCServerException, and a failure while opening the pipes raises a plain
    ''' Exception.
    ''' </summary>
    Public Function Connect() As Boolean
        If Me._isconnected Then Return True

        Me._pipeclireg = New PipeSender(Me.ServerName, 2048, 5000, 3)

        Dim result As String
        result = OBTARIX.IPC.Helper.UTF8BytesToString(Me._pipeclireg.Send(OBTARIX.IPC.Helper.UTF8StringToBytes("REG:" & Me._clientname)))
        Me._pipeclireg = Nothing

        If result = "*OK" Then

            Try
                ' The server session sends to this pipe, named "<unique>_rcv".
                _receiver = New PipeReceiver(Me._clientname & "_rcv",
                                            PipeReceiver.DEF_OPEN_MODE,
                                            PipeReceiver.DEF_PIPE_MODE,
                                            255,
                                            2048,
                                            2048,
                                            30000)
                _receiver.Start()
            Catch ex As Exception
                Throw New Exception("Cannot register client!", ex)
            End Try

            Try
                ' Points at the pipe the server session listens on, named "<unique>_snd".
                Me._sender = New PipeSender(Me._clientname & "_snd", 2048, 5000, 3)
            Catch ex As Exception
                Throw New Exception("Cannot register client!", ex)
            End Try

            Me._isconnected = True
        Else
            Throw New CannotConnectToIPCServerException("IPCServer '" & Me._servername & "' not avaiable!")
        End If

        Me._isdestroyed = False
        Return True

    End Function

    ''' <summary>
    ''' Sends "UNREG:&lt;unique name&gt;" and ignores the reply. The server disposes the matching
    ''' session for any command other than REG. Local pipes are then destroyed, and Connect must be
    ''' called again before Send.
    ''' </summary>
    Public Function Disconnect() As Boolean
        If Not Me._isconnected Then
            Return True
        End If

        Me._pipeclireg = New PipeSender(Me.ServerName, 2048, 5000, 3)

        Dim result As String
        result = OBTARIX.IPC.Helper.UTF8BytesToString(Me._pipeclireg.Send(OBTARIX.IPC.Helper.UTF8StringToBytes("UNREG:" & Me._clientname)))

        Me._pipeclireg = Nothing

        Me._isconnected = False
        InternalDestroy()

        Return True
    End Function

    ''' <summary>
    ''' Returns the server's reply to this message. It throws when Connect has not succeeded or
    ''' Disconnect has been called.
    ''' </summary>
    Public Function Send(ByVal buffer() As Byte) As Byte()
        If Me._isconnected Then
            Return Me._sender.Send(buffer)
        Else
            Throw New Exception("Not connected to IPCServer")
        End If
    End Function

    ''' <summary>
    ''' Server pushes arrive here, and the same args are passed on, so a handler can set OutBuffer
    ''' as the reply.
    ''' </summary>
    Private Sub _receiver_DataReceived(ByVal sender As Object, ByRef e As OBTARIX.IPC.Pipes.PipeDataEventArgs) Handles _receiver.DataReceived
        RaiseEvent ServerDataReceived(Me, e)
    End Sub

    Public ReadOnly Property ClientName() As String
        Get
            Return Me._shortclientname
        End Get
    End Property

    Public ReadOnly Property UniqueClientName() As String
        Get
            Return Me._clientname
        End Get
    End Property

    Public ReadOnly Property ServerName() As String
        Get
            Return Me._servername
        End Get
    End Property

    Public ReadOnly Property IsConnected() As Boolean
        Get
            Return Me._isconnected
        End Get
    End Property

End Class

Public Class CannotConnectToIPCServerException
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

''' <summary>
''' e is passed ByRef, so a handler's changes to the args reach whoever raised the event.
''' </summary>
Public Delegate Sub ClientDataReceivedHandler(ByVal sender As Object, ByRef e As ClientDataReceivedEventArgs)

''' <summary>
''' The client name is set when the args are made. UniqueClientName is set afterwards by the session
''' that raises the event.
''' </summary>
Public Class ClientDataReceivedEventArgs
    Inherits PipeDataEventArgs
    Private _clientname As String
    Private _uniqueclientname As String

    Public Sub New(ByVal clientname As String, ByVal inbuffer() As Byte)
        MyBase.New(inbuffer)
        Me._clientname = clientname
    End Sub

    Public Property ClientName As String
        Get
            Return _clientname
        End Get
        Set(value As String)
            _clientname = value
        End Set
    End Property

    Public Property UniqueClientName As String
        Get
            Return _uniqueclientname
        End Get
        Set(value As String)
            _uniqueclientname = value
        End Set
    End Property
End Class
