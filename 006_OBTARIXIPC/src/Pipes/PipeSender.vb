Imports System.Runtime.InteropServices
Imports System.Threading

Namespace Pipes
''' <summary>
''' Objekt pro odesilani dat
''' </summary>
Public Class PipeSender

#Region "Consts"

    Private Const PIPE_NAME_START As String = "\\.\pipe\"

#End Region

#Region "Win32"

    <DllImport("kernel32", SetLastError:=True)> _
    Private Shared Function WaitNamedPipe(ByVal lpNamedPipeName As String, ByVal nTimeOut As Integer) As Boolean
    End Function

    <DllImport("kernel32", SetLastError:=True)> _
    Private Shared Function CallNamedPipe(ByVal lpNamedPipeName As String, ByRef lpInBuffer As Byte, ByVal nInBufferSize As Integer, ByRef lpOutBuffer As Byte, ByVal nOutBufferSize As Integer, ByRef lpBytesRead As Integer, ByVal nTimeOut As Integer) As Boolean
    End Function

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Nastavi identifikaci serveru
    ''' </summary>
    ''' <param name="pipename"></param>
    Public Sub New(ByVal pipename As String, Optional ByVal receivebuffersize As Integer = 2048, Optional ByVal sendtimeout As Integer = 5000, Optional ByVal trytosendcount As Integer = 3)
        'nastav nazev
        If pipename.ToLower.IndexOf(PIPE_NAME_START.ToLower) <= -1 Then pipename = PIPE_NAME_START & pipename
        _pipename = pipename
        _receivebuffersize = receivebuffersize
        _sendtimeout = sendtimeout
        _trytosendcount = trytosendcount

        If _pipename Is Nothing OrElse _pipename.Length > 209 Then Throw New Exception("Pipe name is not valid or it si too long!")
    End Sub

#End Region

#Region "Variables"

    Private _pipename As String
    Private _receivebuffersize As Integer
    Private _sendtimeout As Integer
    Private _trytosendcount As Integer
    Private _oneway As Boolean = False

#End Region

#Region "Methods"

    ''' <summary>
    ''' Odesila data na server a je-li to povoleno i prijma odpoved
    ''' </summary>
    ''' <param name="buffer">Buffer ktery ma byt odeslan</param>
    ''' <returns>Prijata data nebo zadna data (Nothing)</returns>
    ''' <remarks>
    ''' Pokud je povolen OneWay mod, pak az na vyjimky se nebudou nikdy vracet data, 
    ''' protoze se pracuje ve sdilenem vlakne!
    ''' </remarks>
    Public Function Send(ByVal buffer() As Byte) As Byte()
        If _oneway Then
            'vytvoreni threadu
            Dim oway As New OneWayDataHelper(buffer)
            AddHandler oway.SendData, AddressOf SendOneWayData

            'starting the thread
            Dim t As Thread = New Thread(New ThreadStart(AddressOf oway.RaiseSendDataEvent))

            'start thread
            t.Start()

            Return Nothing
        Else
            Return InternalSend(buffer)
        End If
    End Function

    Private Sub SendOneWayData(ByVal sender As Object, ByVal e As OneWayDataEventArgs)
        InternalSend(e.Buffer)
    End Sub

    Private Function InternalSend(ByVal buffer() As Byte) As Byte()
        Dim intBytesReceive As Integer, bReceiveBuffer(), bSendBuffer() As Byte
        Dim bConnectTrying As Boolean = True, intTryToSend As Integer = 1

        'nemas-li buffer pro odeslani -> obern zpet Nothing
        If buffer Is Nothing OrElse buffer.Length = 0 Then Return Nothing

        'opakuj odesilani
        While bConnectTrying

            'nastav buffer, ktery ma byt odeslan
            bSendBuffer = buffer

            'pokud je dostupna pipe, tak se pokus pripojit
            If WaitNamedPipe(_pipename, _sendtimeout) Then
                'predej bufferu pripravenou velikost pro prijem dat
                ReDim bReceiveBuffer(_receivebuffersize)

                'sends message and receives response from client
                If CallNamedPipe(_pipename, bSendBuffer(0), bSendBuffer.Length, bReceiveBuffer(0), bReceiveBuffer.Length, intBytesReceive, _sendtimeout) Then
                    'ukonci opakovani, protoze se podarilo odeslat data

                    'oriz buffer
                    If intBytesReceive <> 0 Then
                        ReDim Preserve bReceiveBuffer(intBytesReceive - 1)
                    Else
                        bReceiveBuffer = Nothing
                    End If


                    'vrat data ktera prisla zpet
                    bConnectTrying = False
                Else
                    'pokud se nepodarilo, tak zrus buffer dat a zkousej dal
                    bReceiveBuffer = Nothing
                    intTryToSend += 1

                    'pokud uz neni sance odesilat data ukonci zkousky
                    If intTryToSend > _trytosendcount Then Exit While
                End If
            Else
                'pockej chvilicku a zkousej dal
                intTryToSend += 1

                'pokud uz neni sance odesilat data ukonci zkousky
                If intTryToSend > _trytosendcount Then
                    bReceiveBuffer = Nothing
                    Exit While
                End If
            End If
        End While

        'vrat prijata data
        Return bReceiveBuffer
    End Function

#End Region

#Region "Properties"

    Public Property OneWay() As Boolean
        Get
            Return (_oneway)
        End Get
        Set(ByVal value As Boolean)
            _oneway = value
        End Set
    End Property

#End Region

End Class
End Namespace
