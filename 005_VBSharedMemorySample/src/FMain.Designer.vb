Partial Public Class FMain
    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso (components IsNot Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    #Region "Windows Form Designer generated code"

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.label5 = New System.Windows.Forms.Label()
        Me.btnReadSharedObject = New System.Windows.Forms.Button()
        Me.btnWriteSharedObject = New System.Windows.Forms.Button()
        Me.label4 = New System.Windows.Forms.Label()
        Me.txtLName = New System.Windows.Forms.TextBox()
        Me.txtFName = New System.Windows.Forms.TextBox()
        Me.txtSWE = New System.Windows.Forms.TextBox()
        Me.txtRW = New System.Windows.Forms.TextBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.groupBox2 = New System.Windows.Forms.GroupBox()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnRead = New System.Windows.Forms.Button()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label1 = New System.Windows.Forms.Label()
        Me.btnWrite = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        ' 
        ' label5
        ' 
        Me.label5.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.label5.Location = New System.Drawing.Point(12, 172)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(360, 16)
        Me.label5.TabIndex = 29
        Me.label5.Text = "SharedObject sample:"
        ' 
        ' btnReadSharedObject
        ' 
        Me.btnReadSharedObject.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btnReadSharedObject.Location = New System.Drawing.Point(12, 265)
        Me.btnReadSharedObject.Name = "btnReadSharedObject"
        Me.btnReadSharedObject.Size = New System.Drawing.Size(360, 23)
        Me.btnReadSharedObject.TabIndex = 28
        Me.btnReadSharedObject.Text = "Read"
        ' 
        ' btnWriteSharedObject
        ' 
        Me.btnWriteSharedObject.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btnWriteSharedObject.Location = New System.Drawing.Point(12, 237)
        Me.btnWriteSharedObject.Name = "btnWriteSharedObject"
        Me.btnWriteSharedObject.Size = New System.Drawing.Size(360, 23)
        Me.btnWriteSharedObject.TabIndex = 27
        Me.btnWriteSharedObject.Text = "Write"
        ' 
        ' label4
        ' 
        Me.label4.Location = New System.Drawing.Point(192, 193)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(156, 16)
        Me.label4.TabIndex = 26
        Me.label4.Text = "Your last  name:"
        ' 
        ' txtLName
        ' 
        Me.txtLName.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtLName.Location = New System.Drawing.Point(192, 209)
        Me.txtLName.MaxLength = 1024
        Me.txtLName.Name = "txtLName"
        Me.txtLName.Size = New System.Drawing.Size(180, 21)
        Me.txtLName.TabIndex = 25
        Me.txtLName.Text = ""
        ' 
        ' txtFName
        ' 
        Me.txtFName.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtFName.Location = New System.Drawing.Point(12, 209)
        Me.txtFName.MaxLength = 1024
        Me.txtFName.Name = "txtFName"
        Me.txtFName.Size = New System.Drawing.Size(168, 21)
        Me.txtFName.TabIndex = 23
        Me.txtFName.Text = ""
        ' 
        ' txtSWE
        ' 
        Me.txtSWE.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtSWE.Location = New System.Drawing.Point(12, 24)
        Me.txtSWE.MaxLength = 1024
        Me.txtSWE.Name = "txtSWE"
        Me.txtSWE.Size = New System.Drawing.Size(360, 21)
        Me.txtSWE.TabIndex = 15
        Me.txtSWE.Text = ""
        ' 
        ' txtRW
        ' 
        Me.txtRW.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtRW.Location = New System.Drawing.Point(12, 76)
        Me.txtRW.MaxLength = 1024
        Me.txtRW.Name = "txtRW"
        Me.txtRW.Size = New System.Drawing.Size(360, 21)
        Me.txtRW.TabIndex = 18
        Me.txtRW.Text = ""
        ' 
        ' label3
        ' 
        Me.label3.Location = New System.Drawing.Point(12, 193)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(156, 16)
        Me.label3.TabIndex = 24
        Me.label3.Text = "Your first name:"
        ' 
        ' groupBox2
        ' 
        Me.groupBox2.Location = New System.Drawing.Point(-8, 162)
        Me.groupBox2.Name = "groupBox2"
        Me.groupBox2.Size = New System.Drawing.Size(408, 4)
        Me.groupBox2.TabIndex = 22
        Me.groupBox2.TabStop = False
        Me.groupBox2.Text = "groupBox2"
        ' 
        ' groupBox1
        ' 
        Me.groupBox1.Location = New System.Drawing.Point(-12, 52)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(408, 4)
        Me.groupBox1.TabIndex = 21
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "groupBox1"
        ' 
        ' btnRead
        ' 
        Me.btnRead.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btnRead.Location = New System.Drawing.Point(12, 132)
        Me.btnRead.Name = "btnRead"
        Me.btnRead.Size = New System.Drawing.Size(360, 23)
        Me.btnRead.TabIndex = 20
        Me.btnRead.Text = "Read"
        ' 
        ' label2
        ' 
        Me.label2.Location = New System.Drawing.Point(12, 61)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(364, 16)
        Me.label2.TabIndex = 19
        Me.label2.Text = "Sample text that you will write to memory:"
        ' 
        ' label1
        ' 
        Me.label1.Location = New System.Drawing.Point(12, 9)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(364, 16)
        Me.label1.TabIndex = 17
        Me.label1.Text = "Write some text here: (you will see this text in other running instances)"
        ' 
        ' btnWrite
        ' 
        Me.btnWrite.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btnWrite.Location = New System.Drawing.Point(12, 104)
        Me.btnWrite.Name = "btnWrite"
        Me.btnWrite.Size = New System.Drawing.Size(360, 23)
        Me.btnWrite.TabIndex = 16
        Me.btnWrite.Text = "Write"
        ' 
        ' FMain
        ' 
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(382, 297)
        Me.Controls.Add(Me.label5)
        Me.Controls.Add(Me.btnReadSharedObject)
        Me.Controls.Add(Me.btnWriteSharedObject)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.txtLName)
        Me.Controls.Add(Me.txtFName)
        Me.Controls.Add(Me.txtSWE)
        Me.Controls.Add(Me.txtRW)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.groupBox2)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.btnRead)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.btnWrite)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "FMain"
        Me.Text = "SharedMemory sample"
        Me.ResumeLayout(False)
    End Sub

    #End Region

    Friend WithEvents label5 As System.Windows.Forms.Label
    Friend WithEvents btnReadSharedObject As System.Windows.Forms.Button
    Friend WithEvents btnWriteSharedObject As System.Windows.Forms.Button
    Friend WithEvents label4 As System.Windows.Forms.Label
    Friend WithEvents txtLName As System.Windows.Forms.TextBox
    Friend WithEvents txtFName As System.Windows.Forms.TextBox
    Friend WithEvents txtSWE As System.Windows.Forms.TextBox
    Friend WithEvents txtRW As System.Windows.Forms.TextBox
    Friend WithEvents label3 As System.Windows.Forms.Label
    Friend WithEvents groupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnRead As System.Windows.Forms.Button
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents btnWrite As System.Windows.Forms.Button


End Class
