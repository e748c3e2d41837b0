' Provides Windows cross-process signalling and typed values shared by name. SharedEvent wraps a
' named kernel event: creating it starts a watcher thread that blocks on the handle and raises
' EventRaised whenever any holder of the same name pulses it. Disposing it clears the watch flag
' before a final pulse, so the watcher wakes without raising and leaves its loop. Each class in
' SharedMemory derives from MemoryObject, turning one value into bytes for MemoryWrite and back
' after MemoryRead, and most fall back to a type default when no bytes come back or conversion
' fails. Reader and writer must use the same share name and class so the byte layout matches.
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Security.AccessControl
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Threading


#Region " Shared Memory "


Namespace Signals
    ''' <summary>
    ''' Named, process-wide signal: every SharedEvent created with the same name shares one kernel
    ''' event, so a pulse from any of them wakes the watcher threads of all of them.
    ''' </summary>
    Public Class SharedEvent
        Implements IDisposable

#Region "Events"

        ''' <summary>
        ''' Raised on the internal watcher thread, not on the caller's thread, so handlers that
        ''' touch thread-bound objects must marshal back themselves.
        ''' </summary>
        Public Event EventRaised As EventHandler

#End Region

#Region "API"

        Private Declare Function CreateEvent Lib "kernel32" (ByRef lpEventAttributes As Helper.SECURITY_ATTRIBUTES, ByVal bManualReset As Boolean, ByVal bInitialState As Boolean, ByVal lpName As String) As IntPtr
        Private Declare Function PulseEvent Lib "kernel32" (ByVal hEvent As IntPtr) As IntPtr
        Private Declare Function SetEvent Lib "kernel32" (ByVal hEvent As IntPtr) As IntPtr
        Private Declare Function ResetEvent Lib "kernel32" (ByVal hEvent As IntPtr) As IntPtr
        Private Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As IntPtr, ByVal dwMilliseconds As Integer) As Integer
        Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As IntPtr) As IntPtr

        Private Const EVENT_ALL_ACCESS As Integer = &H1 Or &H2
        Private Const ERROR_ALREADY_EXISTS As Integer = 183

#End Region

#Region "Fields"

        Private _sharedname As String = String.Empty
        Private _handle As IntPtr = IntPtr.Zero
        ''' <summary>
        ''' Set once teardown has run, so repeated Dispose calls do nothing.
        ''' </summary>
        Private _alldisposed As Boolean = False
        ''' <summary>
        ''' Read by the watcher thread on every pass; clearing it is the only way the wait loop
        ''' ends.
        ''' </summary>
        Private _watchevent As Boolean = False
        Private _islocked As Boolean = False

#End Region

#Region "Methods"

        ''' <summary>
        ''' A blank or whitespace-only name throws; a Nothing name throws NullReferenceException
        ''' from Trim before the check.
        ''' </summary>
        Public Sub New(ByVal sharedname As String, Optional ByVal raiseonclose As Boolean = False)
            If sharedname.Trim.Length = 0 Then
                Throw New Exception("Event name not set!")
            End If
            Me._sharedname = sharedname
            ' The test is case-insensitive and matches the prefix anywhere in the name: "Foo"
            ' becomes "Global\Foo", while "global\foo" is kept as given.
            If sharedname.ToLower.IndexOf("global\") <= -1 Then
                Me._sharedname = "Global\" & sharedname
            Else
                Me._sharedname = sharedname
            End If
            Me.InternalCreate()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Me._alldisposed = False Then
                Me.InternalDestroy()
            End If
        End Sub

        Private Sub InternalCreate()
            ' The security descriptor is built from the SDDL string and applied to the new event;
            ' its memory is released right after CreateEvent has used it.
            Dim sa As Helper.SECURITY_ATTRIBUTES = Helper.CreateSecAttributes(True, "D:(OA;OI;GAFA;;;WD)")
            ' Manual reset with an initial non-signalled state, so a waiter blocks until someone
            ' pulses; if the name already exists, the existing event's handle is returned and
            ' shared.
            Me._handle = CreateEvent(sa, True, False, Me._sharedname)
            Helper.LocalFree(sa.lpSecurityDescriptor)
            If Me._handle.Equals(IntPtr.Zero) Then
                Throw New Exception("Event handle could not be created!")
            Else
                Me._watchevent = True
                ' The watcher must start only after the handle is valid, since it waits on _handle
                ' immediately.
                Dim v_thread As New Thread(AddressOf WaitForEvent)
                v_thread.Start()
            End If
        End Sub

        Private Sub InternalDestroy()
            Try
                Me._watchevent = False
                ' Order matters: the flag is cleared first, so the pulse wakes this watcher and it
                ' exits without raising; pulsing first would raise one more event and block it
                ' again. Watchers in other processes sharing the name are woken too and do raise
                ' EventRaised.
                Me.[RaiseEvent]()
                CloseHandle(Me._handle)
            Catch ex As Exception
            Finally
                ' Runs even if closing failed, so a second Dispose never pulses or closes again.
                Me._alldisposed = True
            End Try
        End Sub

        ''' <summary>
        ''' Bracketed because RaiseEvent is a keyword. PulseEvent on a manual-reset event releases
        ''' the threads waiting at that moment and leaves it non-signalled, so a process that starts
        ''' waiting later misses this pulse.
        ''' </summary>
        Public Sub [RaiseEvent]()
            If Me._handle.Equals(IntPtr.Zero) = False Then
                PulseEvent(Me._handle)
            End If
        End Sub

        Private Sub WaitForEvent()
            Do While Me._watchevent = True
                ' A return of 0 means the event was signalled; any other result just goes round to
                ' test the flag again.
                If WaitForSingleObject(Me._handle, Threading.Timeout.Infinite) = 0 Then
                    ' Rechecked after waking because teardown pulses the event after clearing the
                    ' flag.
                    If Me._watchevent Then
                        RaiseEvent EventRaised(Me, New EventArgs())
                    End If
                End If
            Loop
        End Sub

        Public ReadOnly Property Handle() As IntPtr
            Get
                Return Me._handle
            End Get
        End Property

        Public ReadOnly Property SharedName() As String
            Get
                Return Me._sharedname
            End Get
        End Property

#End Region

    End Class

End Namespace



Namespace SharedMemory

    ''' <summary>
    ''' Stores a string encoded with Encoding; reader and writer must use the same encoding or the
    ''' text decodes differently.
    ''' </summary>
    Public Class SharedString
        Inherits MemoryObject

#Region "Fields"

        Private _buffersize As Integer
        Private _encoding As System.Text.Encoding = System.Text.Encoding.UTF8

#End Region

#Region "Methods"

        Public Sub New(ByVal sharename As String, ByVal buffersize As Integer, Optional ByVal maxsemaphorescount As Integer = 15)
            MyBase.New(sharename, buffersize, maxsemaphorescount)
            Me._buffersize = buffersize
        End Sub

        Public Sub Write(ByVal value As String)
            ' The limit counts characters, not encoded bytes: with UTF-8, a 5-character string of
            ' two-byte characters encodes to 10 bytes. A Nothing value throws
            ' NullReferenceException here.
            If value.Length > Me._buffersize Then Throw New Exception("string lenght is bigger that memsize in constructor!")
            MyBase.MemoryWrite(Me._encoding.GetBytes(value))
        End Sub

        ''' <summary>
        ''' Returns an empty string both when no bytes come back and when decoding throws.
        ''' </summary>
        Public Function Read() As String
            Dim v_value As String
            Dim v_bytes As Byte() = MyBase.MemoryRead()
            If v_bytes IsNot Nothing Then
                Try
                    v_value = Me._encoding.GetString(v_bytes)
                Catch ex As Exception
                    v_value = String.Empty
                End Try
            Else
                Return String.Empty
            End If
            Return v_value
        End Function

        ''' <summary>
        ''' Changing it affects only later reads and writes; bytes already in memory keep the
        ''' encoding they were written with.
        ''' </summary>
        Public Property Encoding() As System.Text.Encoding
            Get
                Return Me._encoding
            End Get
            Set(ByVal value As System.Text.Encoding)
                Me._encoding = value
            End Set
        End Property

#End Region

    End Class


    ''' <summary>
    ''' Reserves 8 bytes for a 4-byte Single; Read converts only the first 4.
    ''' </summary>
    Public Class SharedSingle
        Inherits MemoryObject

#Region "Methods"

        Public Sub New(ByVal sharename As String, Optional ByVal maxsemaphorescount As Integer = 15)
            MyBase.New(sharename, 8, maxsemaphorescount)
        End Sub

        Public Sub Write(ByVal value As Single)
            Dim v_bytes As Byte() = BitConverter.GetBytes(value)
            If v_bytes IsNot Nothing Then
                MyBase.MemoryWrite(v_bytes)
            Else
                MyBase.MemoryReset()
            End If
        End Sub

        Public Function Read() As Single
            Dim v_value As Single
            Dim v_bytes As Byte() = MyBase.MemoryRead()
            If v_bytes IsNot Nothing Then
                Try
                    ' Throws, and so yields 0, when fewer than 4 bytes come back.
                    v_value = BitConverter.ToSingle(v_bytes, 0)
                Catch ex As Exception
                    v_value = 0F
                End Try
            Else
                Return 0F
            End If
            Return v_value
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Exactly the 2 bytes a Short takes.
    ''' </summary>
    Public Class SharedShort
        Inherits MemoryObject

#Region "Methods"

        Public Sub New(ByVal sharename As String, Optional ByVal maxsemaphorescount As Integer = 15)
            MyBase.New(sharename, 2, maxsemaphorescount)
        End Sub

        Public Sub Write(ByVal value As Short)
            Dim v_bytes As Byte() = BitConverter.GetBytes(value)
            If v_bytes IsNot Nothing Then
                MyBase.MemoryWrite(v_bytes)
            Else
                MyBase.MemoryReset()
            End If
        End Sub

        Public Function Read() As Short
            Dim v_value As Short
            Dim v_bytes As Byte() = MyBase.MemoryRead()
            If v_bytes IsNot Nothing Then
                Try
                    v_value = BitConverter.ToInt16(v_bytes, 0)
                Catch ex As Exception
                    v_value = 0
                End Try
            Else
                Return 0
            End If
            Return v_value
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Stores any XmlSerializer-compatible object as XML text; the reader must pass the same type
    ''' to Read.
    ''' </summary>
    Public Class SharedObject
        Inherits MemoryObject

#Region "Fields"

        Private _buffersize As Integer
        Private _encoding As System.Text.Encoding = System.Text.Encoding.UTF8

#End Region

#Region "Methods"

        Public Sub New(ByVal sharename As String, ByVal buffersize As Integer, Optional ByVal maxsemaphorescount As Integer = 15)
            MyBase.New(sharename, buffersize, maxsemaphorescount)
            Me._buffersize = buffersize
        End Sub

        ''' <summary>
        ''' Both a Nothing value and a failed serialisation throw, so nothing is written in either
        ''' case.
        ''' </summary>
        Public Sub Write(ByVal value As Object)
            If value Is Nothing Then
                Throw New Exception("Cannot write nothing as value.")
            End If
            ' An empty result is how GetXMLFromObject signals that serialisation failed.
            Dim v_xml As String = Me.GetXMLFromObject(value)
            If v_xml.Length = 0 Then
                Throw New Exception("This object cannot be serialized!")
            End If
            MyBase.MemoryWrite(Me._encoding.GetBytes(v_xml))
        End Sub

        ''' <summary>
        ''' Returns Nothing when no bytes come back, when decoding fails or when the XML does not
        ''' match objtype.
        ''' </summary>
        Public Function Read(ByVal objtype As Type) As Object
            Dim v_bytes As Byte() = MyBase.MemoryRead()
            If v_bytes IsNot Nothing Then
                Try
                    Dim v_string As String = Me._encoding.GetString(v_bytes)
                    Dim v_result As Object = SetObjectFromXML(objtype, v_string)
                    Return v_result
                Catch ex As Exception
                    Return Nothing
                End Try
            Else
                Return Nothing
            End If
        End Function

        Private Function GetXMLFromObject(ByVal obj As Object) As String
            Dim v_xml As String
            Dim v_bytes As Byte()
            Try
                ' Uses the runtime type, so a derived object is written with its own members; Read
                ' must then be given that derived type.
                Dim serial As New XmlSerializer(obj.GetType)
                Dim memstream As New MemoryStream()
                serial.Serialize(memstream, obj)
                v_bytes = memstream.ToArray
                memstream.Close()
                memstream = Nothing
                serial = Nothing
                ' The stream's bytes are decoded as UTF-8 here, then re-encoded with _encoding by
                ' Write.
                v_xml = System.Text.Encoding.UTF8.GetString(v_bytes)
            Catch ex As Exception
                v_xml = String.Empty
            End Try
            Return v_xml
        End Function

        ''' <summary>
        ''' Empty text gives Nothing without building a serializer; any parse or type mismatch is
        ''' also turned into Nothing.
        ''' </summary>
        Private Function SetObjectFromXML(ByVal type As System.Type, ByVal strXML As String) As Object
            Try
                If strXML.Length = 0 Then Return Nothing
                Dim serial As New XmlSerializer(type)
                Dim memstream As New MemoryStream
                Dim sw As New StreamWriter(memstream)
                sw.Write(strXML)
                sw.Flush()
                ' Rewinds the stream, since the writer left it at the end and the reader must
                ' start from byte 0.
                memstream.Position = 0
                Dim settings As New XmlReaderSettings()
                ' DTDs are rejected and no resolver is set, so the XML cannot pull in external
                ' entities or files.
                settings.DtdProcessing = DtdProcessing.Prohibit
                settings.XmlResolver = Nothing
                Dim result As Object = serial.Deserialize(XmlReader.Create(memstream, settings))
                sw.Close()
                sw = Nothing
                memstream.Close()
                memstream = Nothing
                serial = Nothing
                Return result
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

#End Region

    End Class

    ''' <summary>
    ''' 8 bytes, matching a Long.
    ''' </summary>
    Public Class SharedLong
        Inherits MemoryObject

#Region "Methods"

        Public Sub New(ByVal sharename As String, Optional ByVal maxsemaphorescount As Integer = 15)
            MyBase.New(sharename, 8, maxsemaphorescount)
        End Sub

        Public Sub Write(ByVal value As Long)
            Dim v_bytes As Byte() = BitConverter.GetBytes(value)
            If v_bytes IsNot Nothing Then
                MyBase.MemoryWrite(v_bytes)
            Else
                MyBase.MemoryReset()
            End If
        End Sub

        Public Function Read() As Long
            Dim v_value As Long
            Dim v_bytes As Byte() = MyBase.MemoryRead()
            If v_bytes IsNot Nothing Then
                Try
                    v_value = BitConverter.ToInt64(v_bytes, 0)
                Catch ex As Exception
                    v_value = 0L
                End Try
            Else
                Return 0L
            End If
            Return v_value
        End Function


#End Region

    End Class

    ''' <summary>
    ''' 4 bytes, matching an Integer.
    ''' </summary>
    Public Class SharedInteger
        Inherits MemoryObject

#Region "Methods"

        Public Sub New(ByVal sharename As String, Optional ByVal maxsemaphorescount As Integer = 15)
            MyBase.New(sharename, 4, maxsemaphorescount)
        End Sub

        Public Sub Write(ByVal value As Integer)
            Dim v_bytes As Byte() = BitConverter.GetBytes(value)
            If v_bytes IsNot Nothing Then
                MyBase.MemoryWrite(v_bytes)
            Else
                MyBase.MemoryReset()
            End If
        End Sub

        Public Function Read() As Integer
            Dim v_value As Integer
            Dim v_bytes As Byte() = MyBase.MemoryRead()
            If v_bytes IsNot Nothing Then
                Try
                    v_value = BitConverter.ToInt32(v_bytes, 0)
                Catch ex As Exception
                    v_value = 0
                End Try
            Else
                Return 0
            End If
            Return v_value
        End Function

#End Region

    End Class

    ''' <summary>
    ''' 8 bytes, matching a Double.
    ''' </summary>
    Public Class SharedDouble
        Inherits MemoryObject

#Region "Methods"

        Public Sub New(ByVal sharename As String, Optional ByVal maxsemaphorescount As Integer = 15)
            MyBase.New(sharename, 8, maxsemaphorescount)
        End Sub

        Public Sub Write(ByVal value As Double)
            Dim v_bytes As Byte() = BitConverter.GetBytes(value)
            If v_bytes IsNot Nothing Then
                MyBase.MemoryWrite(v_bytes)
            Else
                MyBase.MemoryReset()
            End If
        End Sub

        Public Function Read() As Double
            Dim v_value As Double
            Dim v_bytes As Byte() = MyBase.MemoryRead()
            If v_bytes IsNot Nothing Then
                Try
                    v_value = BitConverter.ToDouble(v_bytes, 0)
                Catch ex As Exception
                    v_value = 0R
                End Try
            Else
                Return 0R
            End If
            Return v_value
        End Function

#End Region

    End Class

    ''' <summary>
    ''' 16 bytes, the size of a Decimal.
    ''' </summary>
    Public Class SharedDecimal
        Inherits MemoryObject

#Region "Methods"

        Public Sub New(ByVal sharename As String, Optional ByVal maxsemaphorescount As Integer = 15)
            MyBase.New(sharename, 16, maxsemaphorescount)
        End Sub

        Public Sub Write(ByVal value As Decimal)
            ' Helper.StructToBytes converts the value; a Nothing result resets the memory instead
            ' of writing.
            Dim v_bytes As Byte() = Helper.StructToBytes(value)
            If v_bytes IsNot Nothing Then
                MyBase.MemoryWrite(v_bytes)
            Else
                MyBase.MemoryReset()
            End If
        End Sub

        Public Function Read() As Decimal
            Dim v_value As Decimal
            Dim v_bytes As Byte() = MyBase.MemoryRead()
            If v_bytes IsNot Nothing Then
                ' Unlike the other readers there is no Try here, so an exception from the
                ' conversion reaches the caller.
                v_value = CDec(Helper.BytesToStruct(v_bytes, GetType(Decimal)))
            Else
                Return Decimal.Zero
            End If
            Return v_value
        End Function

#End Region

    End Class


    ''' <summary>
    ''' Passes bytes through unchanged; buffer sizing and any Nothing value are left to
    ''' MemoryObject.
    ''' </summary>
    Public Class SharedByteArray
        Inherits MemoryObject

#Region "Methods"

        Public Sub New(ByVal sharename As String, ByVal buffersize As Integer, Optional ByVal maxsemaphorescount As Integer = 15)
            MyBase.New(sharename, buffersize, maxsemaphorescount)
        End Sub

        Public Sub Write(ByVal value As Byte())
            MyBase.MemoryWrite(value)
        End Sub

        Public Function Read() As Byte()
            ' May return Nothing, exactly as MemoryRead does.
            Return MyBase.MemoryRead()
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Stores the byte widened to a 2-byte Short.
    ''' </summary>
    Public Class SharedByte
        Inherits MemoryObject

#Region "Methods"

        Public Sub New(ByVal sharename As String, Optional ByVal maxsemaphorescount As Integer = 15)
            MyBase.New(sharename, 2, maxsemaphorescount)
        End Sub

        Public Sub Write(ByVal value As Byte)
            ' On a little-endian machine 200 becomes the bytes 200 and 0, so the value sits in the
            ' first byte.
            Dim v_bytes As Byte() = BitConverter.GetBytes(CShort(value))
            If v_bytes IsNot Nothing Then
                MyBase.MemoryWrite(v_bytes)
            Else
                MyBase.MemoryReset()
            End If
        End Sub

        Public Function Read() As Byte
            Dim v_value As Byte
            Dim v_bytes As Byte() = MyBase.MemoryRead()
            If v_bytes IsNot Nothing Then
                Try
                    ' Reads only that first byte; an empty array throws and gives 0.
                    v_value = v_bytes(0)
                Catch ex As Exception
                    v_value = 0
                End Try
            Else
                Return 0
            End If
            Return v_value
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Reserves 4 bytes, though a Boolean converts to a single byte.
    ''' </summary>
    Public Class SharedBoolean
        Inherits MemoryObject

#Region "Methods"

        Public Sub New(ByVal sharename As String, Optional ByVal maxsemaphorescount As Integer = 15)
            MyBase.New(sharename, 4, maxsemaphorescount)
        End Sub

        Public Sub Write(ByVal value As Boolean)
            ' GetBytes gives one byte: 1 for True, 0 for False.
            Dim v_bytes As Byte() = BitConverter.GetBytes(value)
            If v_bytes IsNot Nothing Then
                MyBase.MemoryWrite(v_bytes)
            Else
                MyBase.MemoryReset()
            End If
        End Sub

        Public Function Read() As Boolean
            Dim v_value As Boolean
            Dim v_bytes As Byte() = MyBase.MemoryRead()
            If v_bytes IsNot Nothing Then
                Try
                    ' Any non-zero first byte reads as True.
                    v_value = BitConverter.ToBoolean(v_bytes, 0)
                Catch ex As Exception
                    v_value = False
                End Try
            Else
                Return False
            End If
            Return v_value
        End Function

#End Region

    End Class

End Namespace


''' <summary>
''' Holds one company name and key per process in Shared fields; a later Set replaces both values,
''' and nothing is checked.
''' </summary>
Public Class HSIPCLicense
    Private Shared _companyname As String = String.Empty
    Private Shared _licensekey As String = String.Empty

    Public Shared Sub [Set](ByVal companyname As String, ByVal licensekey As String)
        _companyname = companyname
        _licensekey = licensekey
    End Sub

    ''' <summary>
    ''' Friend, so only code in this assembly can read the stored values back.
    ''' </summary>
    Friend Shared Function GetCompanyName() As String
        Return _companyname
    End Function

    Friend Shared Function GetKey() As String
        Return _licensekey
    End Function
End Class

#End Region
