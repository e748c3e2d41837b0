Partial Class FMain
	Inherits System.Windows.Forms.Form

	'form is disposed
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			InternalDestroy()
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	Friend WithEvents btnStop As System.Windows.Forms.Button
	Friend WithEvents btnStart As System.Windows.Forms.Button
	Friend WithEvents groupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents txtCommand As System.Windows.Forms.TextBox
	Friend WithEvents txtOut As System.Windows.Forms.TextBox
	Friend WithEvents btnSendCommand As System.Windows.Forms.Button
	Friend WithEvents groupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents btnClose As System.Windows.Forms.Button
	Friend WithEvents label1 As System.Windows.Forms.Label
	''' <summary>
	''' Required method for Designer support - do not modify 
	''' the contents of this method with the code editor.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.btnStop = New System.Windows.Forms.Button()
		Me.btnStart = New System.Windows.Forms.Button()
		Me.groupBox2 = New System.Windows.Forms.GroupBox()
		Me.txtCommand = New System.Windows.Forms.TextBox()
		Me.txtOut = New System.Windows.Forms.TextBox()
		Me.btnSendCommand = New System.Windows.Forms.Button()
		Me.groupBox1 = New System.Windows.Forms.GroupBox()
		Me.btnClose = New System.Windows.Forms.Button()
		Me.label1 = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		' 
		' btnStop
		' 
		Me.btnStop.Location = New System.Drawing.Point(8, 36)
		Me.btnStop.Name = "btnStop"
		Me.btnStop.Size = New System.Drawing.Size(100, 23)
		Me.btnStop.TabIndex = 19
		Me.btnStop.Text = "Stop server"
		' 
		' btnStart
		' 
		Me.btnStart.Location = New System.Drawing.Point(8, 8)
		Me.btnStart.Name = "btnStart"
		Me.btnStart.Size = New System.Drawing.Size(100, 23)
		Me.btnStart.TabIndex = 18
		Me.btnStart.Text = "Start server"
		' 
		' groupBox2
		' 
		Me.groupBox2.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
	 Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles))
		Me.groupBox2.Location = New System.Drawing.Point(117, -12)
		Me.groupBox2.Name = "groupBox2"
		Me.groupBox2.Size = New System.Drawing.Size(2, 188)
		Me.groupBox2.TabIndex = 17
		Me.groupBox2.TabStop = False
		Me.groupBox2.Text = "groupBox2"
		' 
		' txtCommand
		' 
		Me.txtCommand.Anchor = (CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
		Me.txtCommand.Location = New System.Drawing.Point(160, 9)
		Me.txtCommand.Name = "txtCommand"
		Me.txtCommand.Size = New System.Drawing.Size(124, 21)
		Me.txtCommand.TabIndex = 15
		Me.txtCommand.Text = ""
		' 
		' txtOut
		' 
		Me.txtOut.AcceptsReturn = True
		Me.txtOut.AcceptsTab = True
		Me.txtOut.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
	 Or System.Windows.Forms.AnchorStyles.Left) _
	 Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles))
		Me.txtOut.BackColor = System.Drawing.SystemColors.Window
		Me.txtOut.Location = New System.Drawing.Point(128, 38)
		Me.txtOut.Multiline = True
		Me.txtOut.Name = "txtOut"
		Me.txtOut.ReadOnly = True
		Me.txtOut.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.txtOut.Size = New System.Drawing.Size(292, 128)
		Me.txtOut.TabIndex = 12
		Me.txtOut.Text = ""
		' 
		' btnSendCommand
		' 
		Me.btnSendCommand.Anchor = (CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
		Me.btnSendCommand.Location = New System.Drawing.Point(296, 8)
		Me.btnSendCommand.Name = "btnSendCommand"
		Me.btnSendCommand.Size = New System.Drawing.Size(124, 23)
		Me.btnSendCommand.TabIndex = 14
		Me.btnSendCommand.Text = "Send to all IPCClients"
		' 
		' groupBox1
		' 
		Me.groupBox1.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
	 Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
		Me.groupBox1.Location = New System.Drawing.Point(-12, 172)
		Me.groupBox1.Name = "groupBox1"
		Me.groupBox1.Size = New System.Drawing.Size(452, 4)
		Me.groupBox1.TabIndex = 13
		Me.groupBox1.TabStop = False
		Me.groupBox1.Text = "groupBox1"
		' 
		' btnClose
		' 
		Me.btnClose.Anchor = (CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
		Me.btnClose.Location = New System.Drawing.Point(346, 182)
		Me.btnClose.Name = "btnClose"
		Me.btnClose.TabIndex = 11
		Me.btnClose.Text = "&Close"
		' 
		' label1
		' 
		Me.label1.Location = New System.Drawing.Point(126, 10)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(92, 20)
		Me.label1.TabIndex = 16
		Me.label1.Text = "Text:"
		Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' FMain
		' 
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
		Me.ClientSize = New System.Drawing.Size(428, 211)
		Me.Controls.Add(Me.btnStop)
		Me.Controls.Add(Me.btnStart)
		Me.Controls.Add(Me.groupBox2)
		Me.Controls.Add(Me.txtCommand)
		Me.Controls.Add(Me.txtOut)
		Me.Controls.Add(Me.btnSendCommand)
		Me.Controls.Add(Me.groupBox1)
		Me.Controls.Add(Me.btnClose)
		Me.Controls.Add(Me.label1)
		Me.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (CByte(238)))
		Me.MinimumSize = New System.Drawing.Size(432, 224)
		Me.Name = "FMain"
		Me.Text = "IPC Server sample"
		Me.ResumeLayout(False)
	End Sub

End Class
