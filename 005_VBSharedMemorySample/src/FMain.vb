' A Windows Forms demo that passes text and a small object between processes through three named
' shared-memory instances. One string is written on every keystroke and read back when its
' ValueChanged event fires. The second string and the object are written and read only on button
' clicks. The object is built from the two name boxes as a MyTestClass and read back by type. All
' three instances are disposed when the form closes.
Imports System.ComponentModel
Imports OBTARIX.IPC.SharedMemory

'------------------------------------------------------------------------------------------	
'	Helper class to place in memory as an object
'------------------------------------------------------------------------------------------	
Public Class MyTestClass
    Private _firstname As String
    Private _lastname As String
    Public Sub New()
    End Sub

    Public Sub New(fn As String, ln As String)
        Me._firstname = fn
        Me._lastname = ln
    End Sub

    Public Property FirstName() As String
        Get 
Return _firstname 
End Get
        Set(value As String)
             _firstname = Value 
End Set
    End Property

    Public Property LastName() As String
        Get 
Return _lastname 
End Get
        Set(value As String)
             _lastname = Value 
End Set
    End Property
End Class

Public Class FMain
Inherits System.Windows.Forms.Form

<STAThread()> _
Public Shared Sub Main()
Application.Run(New FMain())
End Sub

Dim _shWEstring As New OBTARIX.IPC.SharedMemory.SharedString("shared_string_with_events",1024, 15)
    Dim _shRWstring As New OBTARIX.IPC.SharedMemory.SharedString("shared_string_test",1024, 15)
    ''' <summary>
    ''' The object area is given three times the size argument of the strings.
    ''' </summary>
    Dim _shMyObject As New OBTARIX.IPC.SharedMemory.SharedObject("shared_object_test", 3*1024, 15)

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub FMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Only this string gets a change handler, so the other two update only when a button is
        ' clicked.
        AddHandler _shWEstring.ValueChanged, AddressOf _shWEstring_ValueChanged
End Sub

    Private Sub FMain_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        ' Each instance is set to Nothing after Dispose, so a second Closing skips it.
        If (_shWEstring IsNot Nothing) Then
_shWEstring.Dispose()
_shWEstring = Nothing
        End If
If (_shRWstring IsNot Nothing) Then
_shRWstring.Dispose()
_shRWstring = Nothing
        End If
        If (_shMyObject IsNot Nothing) Then
            _shMyObject.Dispose()
            _shMyObject = Nothing
        End If
    End Sub

Private Sub txtSWE_TextChanged(sender As Object, e As EventArgs) Handles txtSWE.TextChanged
_shWEstring.Write(txtSWE.Text)
End Sub

Private Sub _shWEstring_ValueChanged(sender As Object, e As EventArgs)
' Raised on the event's watcher thread: the box is set on the form's own thread.
Dim v_text As String = _shWEstring.Read()
Me.BeginInvoke(New MethodInvoker(Sub() txtSWE.Text = v_text))
End Sub

Private Sub btnWrite_Click(sender As Object, e As EventArgs) Handles btnWrite.Click
_shRWstring.Write(txtRW.Text)
End Sub

Private Sub btnRead_Click(sender As Object, e As EventArgs) Handles btnRead.Click
  txtRW.Text = _shRWstring.Read()
End Sub

    Private Sub btnWriteSharedObject_Click(sender As Object, e As EventArgs) Handles btnWriteSharedObject.Click
        Dim n As New MyTestClass(txtFName.Text, txtLName.Text)
        _shMyObject.Write(n)
        n = Nothing
    End Sub

    Private Sub btnReadSharedObject_Click(sender As Object, e As EventArgs) Handles btnReadSharedObject.Click
        ' Read is given the target type. A Nothing result leaves the boxes as they are.
        Dim o As Object = _shMyObject.Read(GetType(MyTestClass))
        If (o IsNot Nothing) Then
            Try
                Dim p As MyTestClass = CType(o, MyTestClass)
                txtFName.Text = p.FirstName
                txtLName.Text = p.LastName
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub
End Class
