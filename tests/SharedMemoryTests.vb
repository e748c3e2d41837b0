Imports System.Threading
Imports OBTARIX.IPC.SharedMemory

Public Class SharedMemoryTests

    ''' <summary>
    ''' Writes the value through one instance and reads it through another of the same name.
    ''' </summary>
    Private Shared Sub AssertReadsBack(ByVal make As Func(Of String, MemoryObject), ByVal value As Object)
        Dim name As String = Unique("value")
        Using writer As MemoryObject = make(name), reader As MemoryObject = make(name)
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
        AssertReadsBack(Function(n) New SharedDecimal(n), -79228162514264337593543950.335D)
        AssertReadsBack(Function(n) New SharedString(n, 16), "sixteen chars ok")
        AssertReadsBack(Function(n) New SharedByteArray(n, 5), New Byte() {0, 1, 254, 255, 7})
    End Sub

    <Fact>
    Public Sub ObjectWrittenByOneInstanceReadsBackInAnother()
        Dim name As String = Unique("object")
        Using writer As New SharedObject(name, 1024), reader As New SharedObject(name, 1024)
            writer.Write(New VB_SharedMemory_Sample.MyTestClass("Ada", "Lovelace"))

            Dim person As VB_SharedMemory_Sample.MyTestClass = reader.Read(GetType(VB_SharedMemory_Sample.MyTestClass))
            Assert.Equal("Ada", person.FirstName)
            Assert.Equal("Lovelace", person.LastName)
        End Using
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
                                    Return one.Read() = "news" AndAlso readed.Wait(100)
                                End Function))
        End Using
    End Sub

    <Fact>
    Public Sub RefusesTooLongStringsAndNothingObjects()
        Using text As New SharedString(Unique("short"), 4), item As New SharedObject(Unique("item"), 64)
            Assert.Equal("string lenght is bigger that memsize in constructor!", Assert.Throws(Of Exception)(Sub() text.Write("12345")).Message)
            Assert.Equal("Cannot write nothing as value.", Assert.Throws(Of Exception)(Sub() item.Write(Nothing)).Message)
        End Using
    End Sub

End Class
