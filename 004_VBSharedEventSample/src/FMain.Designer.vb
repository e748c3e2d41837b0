Partial Public Class FMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents btnRaise As System.Windows.Forms.Button
    Friend WithEvents txtOut As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnRaise = New System.Windows.Forms.Button
        Me.txtOut = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'btnRaise
        '
        Me.btnRaise.Location = New System.Drawing.Point(8, 8)
        Me.btnRaise.Name = "btnRaise"
        Me.btnRaise.Size = New System.Drawing.Size(326, 23)
        Me.btnRaise.TabIndex = 3
        Me.btnRaise.Text = "Raise SharedEvent"
        '
        'txtOut
        '
        Me.txtOut.Location = New System.Drawing.Point(8, 36)
        Me.txtOut.Multiline = True
        Me.txtOut.Name = "txtOut"
        Me.txtOut.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtOut.Size = New System.Drawing.Size(324, 92)
        Me.txtOut.TabIndex = 2
        Me.txtOut.Text = ""
        '
        'FMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(340, 135)
        Me.Controls.Add(Me.btnRaise)
        Me.Controls.Add(Me.txtOut)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "FMain"
        Me.Text = "Shared Event Sample"
        Me.ResumeLayout(False)

    End Sub

End Class 'FMain
