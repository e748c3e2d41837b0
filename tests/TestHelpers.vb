Imports System.Threading

Friend Module TestHelpers

    ''' <summary>
    ''' A name of its own for each test, so that no two tests meet on a pipe or a shared object.
    ''' </summary>
    Public Function Unique(ByVal prefix As String) As String
        Return prefix & "_" & Guid.NewGuid().ToString("N").Substring(0, 12)
    End Function

    ''' <summary>
    ''' Waits up to ten seconds for the condition, pumping the form messages of this thread when asked.
    ''' </summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal pump As Boolean = False) As Boolean
        Dim deadline As DateTime = DateTime.Now.AddSeconds(10)
        Do Until condition()
            If DateTime.Now > deadline Then Return False
            If pump Then Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return True
    End Function

    Public Function FindControl(ByVal form As Form, ByVal name As String) As Control
        Return form.Controls.Find(name, True)(0)
    End Function

    Public Sub Click(ByVal form As Form, ByVal button As String)
        CType(FindControl(form, button), Button).PerformClick()
    End Sub

End Module
