Imports System.IO
Imports System.Threading
Imports OBTARIX.IPC.SharedMemory

''' <summary>
''' Each test uses unique names, so its instances meet only each other; the /proc checks need Linux.
''' </summary>
Public Class SharedMemoryTests

    ''' <summary>
    ''' Writes the value through one instance and reads it through another of the same name.
    ''' </summary>
    Private Shared Sub AssertReadsBack(ByVal make As Func(Of String, MemoryObject), ByVal value As Object)
        Dim name As String = Unique("value")
        ' Two instances opened on one name share the same memory, so the reader sees the writer's
        ' value.
        Using writer As MemoryObject = make(name), reader As MemoryObject = make(name)
            ' Typed as Object, so Write and Read are bound late to the concrete type that each
            ' factory returns.
            Dim w As Object = writer, r As Object = reader
            w.Write(value)
            Assert.Equal(value, r.Read())
        End Using
    End Sub

    <Fact>
    Public Sub EachTypedValueWrittenByOneInstanceReadsBackInAnother()
        AssertReadsBack(Function(n) New SharedInteger(n), -123456789)
        AssertReadsBack(Function(n) New SharedLong(n), Long.MinValue + 7)
        AssertReadsBack(Function(n) New SharedShort(n), CShort(-12345))
        AssertReadsBack(Function(n) New SharedByte(n), CByte(200))
        AssertReadsBack(Function(n) New SharedBoolean(n), True)
        AssertReadsBack(Function(n) New SharedDouble(n), Math.PI)
        AssertReadsBack(Function(n) New SharedSingle(n), 2.5F)
        ' Has the digits of Decimal.MinValue with a scale of 3, so sign, scale and all 96 bits
        ' must survive.
        AssertReadsBack(Function(n) New SharedDecimal(n), -79228162514264337593543950.335D)
        ' The value is exactly 16 characters and fills the whole 16-sized area.
        AssertReadsBack(Function(n) New SharedString(n, 16), "sixteen chars ok")
        ' Includes the edge values 0 and 255.
        AssertReadsBack(Function(n) New SharedByteArray(n, 5), New Byte() {0, 1, 254, 255, 7})
    End Sub

    <Fact>
    Public Sub ObjectWrittenByOneInstanceReadsBackInAnother()
        Dim name As String = Unique("object")
        Using writer As New SharedObject(name, 1024), reader As New SharedObject(name, 1024)
            writer.Write(New VB_SharedMemory_Sample.MyTestClass("Ada", "Lovelace"))

            ' Read takes the type to build from the stored data.
            Dim person As VB_SharedMemory_Sample.MyTestClass = reader.Read(GetType(VB_SharedMemory_Sample.MyTestClass))
            Assert.Equal("Ada", person.FirstName)
            Assert.Equal("Lovelace", person.LastName)
        End Using
    End Sub

    <Fact>
    Public Sub AnotherThreadReadsWhatTheCreatorWrote()
        Dim name As String = Unique("thread")
        Using creator As New SharedInteger(name)
            creator.Write(42)

            ' The second instance is opened on another thread; the timeout turns a block on the
            ' creator's mutex into a failure instead of a hang.
            Dim read As Task(Of Integer) = Task.Run(Function()
                                                        Using other As New SharedInteger(name)
                                                            Return other.Read()
                                                        End Using
                                                    End Function)

            Assert.True(read.Wait(10000), "the other thread still waits for the creator's mutex")
            Assert.Equal(42, read.Result)
        End Using
    End Sub

    <Fact>
    Public Sub GlobalPrefixedAndPlainNamesMeetOnOneObject()
        Dim name As String = Unique("global")
        ' A name with the "Global\" prefix and the same name without it open one shared object.
        Using prefixed As New SharedString("Global\" & name, 16), plain As New SharedString(name, 16)
            prefixed.Write("one object")
            Assert.Equal("one object", plain.Read())
        End Using

        Using prefixed As New Signals.SharedEvent("Global\" & name), plain As New Signals.SharedEvent(name)
            Dim raised As New ManualResetEventSlim(False)
            AddHandler plain.EventRaised, Sub(s, e) raised.Set()
            ' The raise is repeated because a pulse reaches only a watcher that is already
            ' waiting.
            Assert.True(WaitFor(Function()
                                    prefixed.[RaiseEvent]()
                                    Return raised.Wait(100)
                                End Function))
        End Using
    End Sub

    <Fact>
    Public Sub DisposeUnmapsTheSharedView()
        Dim name As String = Unique("unmap")
        Dim value As New SharedInteger(name)
        ' The mapped view appears in /proc/self/maps under the name with ".map" added, and must be
        ' gone after Dispose.
        Assert.Contains(name & ".map", File.ReadAllText("/proc/self/maps"))

        value.Dispose()

        Assert.DoesNotContain(name & ".map", File.ReadAllText("/proc/self/maps"))
    End Sub

    <Fact>
    Public Sub WriteAndReadAreSignalledToTheOtherInstance()
        Dim name As String = Unique("signal")
        Using one As New SharedString(name, 32), other As New SharedString(name, 32)
            Dim changed As New ManualResetEventSlim(False), readed As New ManualResetEventSlim(False)
            AddHandler other.ValueChanged, Sub(s, e) changed.Set()
            AddHandler other.ValueReaded, Sub(s, e) readed.Set()

            ' A pulse reaches only a watcher that already waits, so the first ones may pass unseen.
            Assert.True(WaitFor(Function()
                                    one.Write("news")
                                    Return changed.Wait(100)
                                End Function))
            Assert.True(WaitFor(Function()
                                    ' A Read on one instance raises ValueReaded on the other, and
                                    ' is retried for the same reason as the write.
                                    Return one.Read() = "news" AndAlso readed.Wait(100)
                                End Function))
        End Using
    End Sub

    <Fact>
    Public Sub RefusesTooLongValuesAndNothingObjects()
        Using text As New SharedString(Unique("short"), 4), item As New SharedObject(Unique("item"), 64)
            ' A five-character string doesn't fit the 4-sized area, and a Nothing object is
            ' refused; both messages match the library's text exactly.
            Assert.Equal("string lenght is bigger that memsize in constructor!", Assert.Throws(Of Exception)(Sub() text.Write("12345")).Message)
            Assert.Equal("Cannot write nothing as value.", Assert.Throws(Of Exception)(Sub() item.Write(Nothing)).Message)
        End Using

        Using bytes As New SharedByteArray(Unique("bytes"), 4)
            bytes.Write(New Byte() {1, 2, 3, 4})
            ' The rejected five-byte write leaves the earlier four bytes in place, as the read
            ' then shows.
            Assert.Throws(Of Exception)(Sub() bytes.Write(New Byte() {9, 9, 9, 9, 9}))
            Assert.Equal(New Byte() {1, 2, 3, 4}, bytes.Read())
        End Using
    End Sub

End Class
