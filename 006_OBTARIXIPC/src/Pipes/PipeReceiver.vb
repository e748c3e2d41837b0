Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.IO

Namespace Pipes
''' <summary>
''' Objekt pro prijmani dat
''' </summary>
Public Class PipeReceiver
    Implements IDisposable

#Region "Const"

    Private Const PIPE_ACCESS_OUTBOUND As Integer = &H2     'prouda jen od serveru na client
    Private Const PIPE_ACCESS_DUPLEX As Integer = &H3       'prouda jen od serveru na client i zpet
    Private Const PIPE_ACCESS_INBOUND As Integer = &H1      'prouda jen od clienta na server
    Private Const PIPE_WAIT As Integer = &H0                'metoda bude blokovana az skonci
    Private Const PIPE_NOWAIT As Integer = &H1               'metoda neblokuje vlakno ktere ji vykonava
    Private Const PIPE_READMODE_BYTE As Integer = &H0       'data jsou zapisovana jako radek bajtu
    Private Const PIPE_READMODE_MESSAGE As Integer = &H2    'data jsou zapisovana jako zpravy
    Private Const PIPE_TYPE_BYTE As Integer = &H0           'prenos jako radek bajtu
    Private Const PIPE_TYPE_MESSAGE As Integer = &H4        'prenos jako zpravy
    Private Const FILE_ATTRIBUTE_NORMAL As Integer = &H80   'normalni soubor
    Private Const FILE_FLAG_NO_BUFFERING As Integer = &H20000000 'nebude se cist z bufferu ale primo z pipe
    Private Const FILE_FLAG_WRITE_THROUGH As Integer = &H80000000 'otevreni pro primy prenos
    Private Const PIPE_UNLIMITED_INSTANCES As Integer = &HFF 'Unlimited
    Public Const DEF_OPEN_MODE As Integer = PIPE_ACCESS_DUPLEX Or FILE_FLAG_WRITE_THROUGH
    Public Const DEF_PIPE_MODE As Integer = PIPE_TYPE_MESSAGE Or PIPE_READMODE_MESSAGE Or PIPE_WAIT

    Private Const PIPE_NAME_START As String = "\\.\pipe\"
    Private Const ERROR_PIPE_CONNECTED As Integer = 535     'client se pripojil jeste pred ConnectNamedPipe

#End Region

#Region "Win32 API"

    ''' <summary>
    ''' Win32 API-vytvori pojmenovanou pipe
    ''' </summary>
    ''' <param name="lpName">Nazev pipe</param>
    ''' <param name="nTimeOut">Cas, po ktery probiha pokus o navazani spojeni se serverem (mely by byt 0)</param>
    ''' <returns>Uspesnost operace</returns>
    <DllImport("kernel32", SetLastError:=True)> _
    Private Shared Function CreateNamedPipe(ByVal lpName As String, ByVal dwOpenMode As Integer, ByVal dwPipeMode As Integer, ByVal nMaxInstances As Integer, ByVal nOutBufferSize As Integer, ByVal nInBufferSize As Integer, ByVal nDefaultTimeOut As Integer, ByRef lpSecurityAttributes As SECURITY_ATTRIBUTES) As IntPtr
    End Function

    ''' <summary>
    ''' Win32 API-Rozpojuje zadany klient od serveru
    ''' </summary>
    ''' <param name="hNamedPipe">Handler pipe</param>
    ''' <returns>True/False</returns>
    <DllImport("kernel32", SetLastError:=True)> _
    Private Shared Function DisconnectNamedPipe(ByVal hNamedPipe As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Win32 API-Ceka az prijde spojeni od client do server
    ''' </summary>
    ''' <param name="hNamedPipe">Handler pipe</param>
    ''' <returns>Uspesnost operace</returns>
    <DllImport("kernel32", SetLastError:=True)> _
    Private Shared Function ConnectNamedPipe(ByVal hNamedPipe As IntPtr, ByVal lpOverlapped As Boolean) As Boolean
    End Function

    ''' <summary>
    ''' Win32 API-Posle data na server a prijme odpoved (posle data a precte information)
    ''' </summary>
    ''' <param name="lpNamedPipeName">Nazev pipe</param>
    ''' <param name="lpInBuffer">Buffer pro odesilana data</param>
    ''' <param name="nInBufferSize">Velikost bufferu</param>
    ''' <param name="lpOutBuffer">Buffer, do ktereho ma byt nacitana odpoved</param>
    ''' <param name="nOutBufferSize">Velikost bufferu</param>
    ''' <param name="lpBytesRead">Predavana promenna do ktere bude navraceno kolik bajtu se vlastne precetlo</param>
    ''' <param name="nTimeOut">Timeout operace</param>
    ''' <returns>Uspesnost operace</returns>
    <DllImport("kernel32", SetLastError:=True)> _
    Private Shared Function CallNamedPipe(ByVal lpNamedPipeName As String, ByRef lpInBuffer As Byte, ByVal nInBufferSize As Integer, ByRef lpOutBuffer As Byte, ByVal nOutBufferSize As Integer, ByRef lpBytesRead As Integer, ByVal nTimeOut As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Win32 API-Zjisti pocet bajtu, ktere cekaji na precteni
    ''' </summary>
    ''' <param name="hNamedPipe">Handler pipe</param>
    ''' <param name="lpBuffer">Pouze pokud hNamedPipe je unamed pipe, pak vrati prijaty data</param>
    ''' <param name="nBufferSize">Velikost bufferu</param>
    ''' <param name="lpBytesRead">Predavana promenna do ktere bude navraceno kolik bajtu se vlastne precetlo</param>
    ''' <param name="lpTotalBytesAvail">Predavana promenna do ktere bude navraceny kolik bajtu se vlastne spravne precetlo</param>
    ''' <param name="lpBytesLeftThisMessage">Počet zbývajících bajtů při přenosu po zprávách</param>
    <DllImport("kernel32", SetLastError:=True)> _
    Private Shared Function PeekNamedPipe(ByVal hNamedPipe As IntPtr, ByRef lpBuffer As IntPtr, ByVal nBufferSize As Integer, ByRef lpBytesRead As Integer, ByRef lpTotalBytesAvail As Integer, ByRef lpBytesLeftThisMessage As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Win32 API-cte data z pipe
    ''' </summary>
    ''' <param name="hFile">Handler pipe</param>
    ''' <param name="lpBuffer">Buffer pro nacitana data</param>
    ''' <param name="nNumberOfBytesToRead">Počet bajtů k přečtení</param>
    ''' <param name="lpNumberOfBytesRead">Predavana promenna do ktere bude navraceno kolik bajtu se vlastne precetlo</param>
    <DllImport("kernel32", SetLastError:=True)> _
    Private Shared Function ReadFile(ByVal hFile As IntPtr, ByRef lpBuffer As Byte, ByVal nNumberOfBytesToRead As Integer, ByRef lpNumberOfBytesRead As Integer, ByVal lpOverlapped As Boolean) As Boolean
    End Function

    ''' <summary>
    ''' Win32 API-zapis data do pipe
    ''' </summary>
    ''' <param name="hFile">Handler pipe</param>
    ''' <param name="lpBuffer">Buffer odesilanych dat</param>
    ''' <param name="nNumberOfBytesToWrite">Velikost bufferu</param>
    ''' <param name="lpNumberOfBytesWritten">Predavana promenna do ktere bude navraceno kolik bajtu se vlastne zapsalo</param>
    <DllImport("kernel32", SetLastError:=True)> _
    Private Shared Function WriteFile(ByVal hFile As IntPtr, ByRef lpBuffer As Byte, ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer, ByVal lpOverlapped As Boolean) As Boolean
    End Function

    ''' <summary>
    ''' Vyprazdni soubor
    ''' </summary>
    <DllImport("kernel32", SetLastError:=True)> _
    Private Shared Function FlushFileBuffers(ByVal hFile As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Close pipe file
    ''' </summary>
    <DllImport("kernel32", SetLastError:=True)> _
    Private Shared Function CloseHandle(ByVal hObject As IntPtr) As Boolean
    End Function

#End Region

#Region "Events"

    ''' <summary>
    ''' Nastane tehdy pokud je prijmuta zprava
    ''' </summary>
    Public Event DataReceived As PipeDataReceivedHandler

#End Region

#Region "Variables"

    Private _pipename As String = String.Empty
    Private _hpipe As IntPtr = IntPtr.Zero
    Private _isdestroyed As Boolean = False
    Private _thread As Thread = Nothing
    Private _isworking As Boolean = False
    Private _iswaitingforconnection As Boolean = False
    Private _exitthread As Boolean = False

#End Region

#Region "Constructor / destructor"

    ''' <summary>
    ''' Konstruktor
    ''' </summary>
    ''' <param name="pipename">Nazev pojmenovane pipe</param>
    ''' <param name="openmode">Modus prevodu dat (defaultne obousmerne, zapis na primo)</param>
    ''' <param name="pipemode">Modus pro nastaveni (defaultne prenos po zpravach, cteni zprav, s cekanim)</param>
    ''' <param name="maxinstances">Maximallni pocet instanci, ktere se mohou pripojit</param>
    ''' <param name="outbuffersize">Velikost vystupniho bufferu</param>
    ''' <param name="inbuffersize">Velikost vstupniho bufferu</param>
    ''' <param name="defaulttimeout">Pokud nema byt blokovano, tak by mely byt 0</param>
    Public Sub New(ByVal pipename As String, Optional ByVal openmode As Integer = DEF_OPEN_MODE, _
                   Optional ByVal pipemode As Integer = DEF_PIPE_MODE, _
                   Optional ByVal maxinstances As Integer = PIPE_UNLIMITED_INSTANCES, _
                   Optional ByVal outbuffersize As Integer = 2048, Optional ByVal inbuffersize As Integer = 2048, _
                   Optional ByVal defaulttimeout As Integer = 30000)

        'nastav nazev
        If pipename.ToLower.IndexOf(PIPE_NAME_START.ToLower) <= -1 Then pipename = PIPE_NAME_START & pipename
        _pipename = pipename

        'valide pipe nema prekrocit delku 209 znaku
        If _pipename Is Nothing OrElse _pipename.Length > 209 Then Throw New Exception("Pipe name is not valid!")

        'vytvor objekt pipe (pristup ma jen vlastnik, system a administratori)
        Dim secAttributes As SECURITY_ATTRIBUTES = CreateSecAttributes(True, "D:(A;;GA;;;SY)(A;;GA;;;BA)(A;;GA;;;OW)")
        _hpipe = CreateNamedPipe(_pipename, openmode, pipemode,
            maxinstances, outbuffersize, inbuffersize, defaulttimeout, secAttributes)

        LocalFree(secAttributes.lpSecurityDescriptor)

        'osetreni chyby
        If _hpipe.ToInt32 = -1 Then
            Throw New Exception("Can not create named pipe with this parameters!" & Environment.NewLine & _
                "Win32 error: " & System.Runtime.InteropServices.Marshal.GetLastWin32Error.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Ukonci praci s pipe
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        InternalDestroy()
    End Sub

    ''' <summary>
    ''' ukonceni objektu
    ''' </summary>
    Private Sub InternalDestroy()
        If Not _isdestroyed Then
            Try
                [Stop]()
                CloseHandle(_hpipe)
            Catch ex As Exception
                'tady neni co resit
            Finally
                _isdestroyed = True
            End Try
        End If
    End Sub

#End Region

#Region "Start / Stop methods"

    ''' <summary>
    ''' Spusti vlakno, ktere bude obsluhovat prichozi data
    ''' </summary>
    Public Function Start() As Boolean
        'spust vlakno, ktere zpracuje data a neshodi hlavni proces
        If Not _isworking Then
            _exitthread = False
            _thread = New Thread(AddressOf WaitForConnection)
            _thread.Name = "Named pipe '" & _pipename & "'"
            _thread.Start()

            _isworking = True
        End If

        Return _isworking
    End Function

    ''' <summary>
    ''' Ukonci zpracovani cteni pipe
    ''' </summary>
    Public Function [Stop]() As Boolean
        If _isworking Then
            Try
                'pozadej thread o ukonceni
                _exitthread = True

                'otevri a zavri pipu (trik, aby se odblokovala)
                CallNamedPipe(_pipename, Nothing, 0, Nothing, 0, Nothing, 30000)
                _isworking = False

                'abort thread, pokud tak neucinilo
                _thread.Abort()
            Catch ex As ThreadAbortException
            Catch ex As Exception
                'nedelej nic
            Finally
                _thread = Nothing
            End Try
        End If

        Return (Not _isworking)
    End Function

#End Region

#Region "Private methods"

    ''' <summary>
    ''' Thread metoda, ktera ceka na data ze strany clienta
    ''' </summary>
    Private Sub WaitForConnection()
        'Nekonecna smycka pro vstup dat od clientu
        Dim intBytesReaded As Integer, intBytesWriten As Integer, intBytesToRead As Integer, arrBytesToRead() As Byte, intWaits As Integer
        While Not _exitthread
            'povol prichozi spojeni
            _iswaitingforconnection = True

            'ceka na prijeti pozadavku (je vytvorena ali neni otevrena)
            If ConnectNamedPipe(_hpipe, False) OrElse Marshal.GetLastWin32Error = ERROR_PIPE_CONNECTED Then
                If _exitthread Then
                    'rozved spojení
                    DisconnectNamedPipe(_hpipe)
                    Exit While
                End If

                'zkus navazat spojeni s clientem (data mohou prijit az chvili po pripojeni, cekej na ne az 1 s)
                intBytesToRead = WaitingDataSize(_hpipe)
                intWaits = 0
                While intBytesToRead = 0 AndAlso intWaits < 100
                    Thread.Sleep(10)
                    intWaits += 1
                    intBytesToRead = WaitingDataSize(_hpipe)
                End While
                If intBytesToRead > 0 Then
                    'naplnit bufferem
                    ReDim arrBytesToRead(intBytesToRead - 1)
                    'zavolej volani precteni dat z pipe a nacti je do bufferu
                    ReadFile(_hpipe, arrBytesToRead(0), intBytesToRead, intBytesReaded, False)

                    'vyvolej event
                    Dim e As New PipeDataEventArgs(arrBytesToRead)
                    RaiseEvent DataReceived(Me, e)

                    'pokud neni odpoved, odesle prazdnou zpravu
                    If e.OutBuffer Is Nothing OrElse e.OutBuffer.Length = 0 Then
                        WriteFile(_hpipe, 0, 0, intBytesWriten, False)
                    Else
                        WriteFile(_hpipe, e.OutBuffer(0), e.OutBuffer.Length, intBytesWriten, False)
                    End If

                    FlushFileBuffers(_hpipe)
                End If
            End If

            'rozved spojení
            DisconnectNamedPipe(_hpipe)

            'pockej chviliku
            Thread.Sleep(100)

            'zakaz dalsi prichozi spojeni
            _iswaitingforconnection = False
        End While
    End Sub

    ''' <summary>
    ''' Pripravi cteni pipe
    ''' </summary>
    ''' <remarks>Metoda je volana vzdy pokud je navazano spojeni</remarks>
    Private Function WaitingDataSize(ByVal hPipe As IntPtr) As Integer
        'ulozi si velikost bajtu v bufferu, ktere cekaji na odeslani 
        'a precte do neidentifikovane promenne prijata data
        Dim result As Boolean, dataSize As Integer, lpBuffer As New IntPtr, bytesLeftThisMessage As Integer
        result = PeekNamedPipe(hPipe, lpBuffer, 0, 0, dataSize, bytesLeftThisMessage)

        'kontrola jestli pozadavek probehl v poradku
        If Not result Then dataSize = 0

        'vrati velikost dat, ktera cekaji ve vstupnim bufferu
        Return dataSize
    End Function

#End Region

#Region "Properties"

    ReadOnly Property PipeName() As String
        Get
            Return _pipename
        End Get
    End Property

    ReadOnly Property Handle() As IntPtr
        Get
            Return _hpipe
        End Get
    End Property

    ReadOnly Property IsWorking() As Boolean
        Get
            Return _isworking
        End Get
    End Property

    ReadOnly Property IsWaitingForConnection() As Boolean
        Get
            Return _iswaitingforconnection
        End Get
    End Property

#End Region

End Class

Public Delegate Sub PipeDataReceivedHandler(ByVal sender As Object, ByRef e As PipeDataEventArgs)

Public Class PipeDataEventArgs
    Inherits EventArgs

    Private _inbuffer() As Byte
    Private _outbuffer() As Byte

    Sub New()
    End Sub

    Sub New(ByVal inbuffer() As Byte)
        _inbuffer = inbuffer
    End Sub

#Region "Properties"

    Public Property InBuffer() As Byte()
        Get
            Return _inbuffer
        End Get
        Set(ByVal value() As Byte)
            _inbuffer = value
        End Set
    End Property

    Public Property OutBuffer() As Byte()
        Get
            Return _outbuffer
        End Get
        Set(ByVal value() As Byte)
            _outbuffer = value
        End Set
    End Property

#End Region

End Class
End Namespace
