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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FMain))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.btn_View_CS_IPCClientServer = New System.Windows.Forms.Button()
        Me.btn_View_VB_IPCClientServer = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.btn_Run_IPCClient = New System.Windows.Forms.Button()
        Me.btn_Run_IPCServer = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.btn_View_CS_SharedMemory = New System.Windows.Forms.Button()
        Me.btn_View_VB_SharedMemory = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.btn_Run_SharedMemory = New System.Windows.Forms.Button()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.btn_View_CS_SharedEvent = New System.Windows.Forms.Button()
        Me.btn_View_VB_SharedEvent = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.btn_Run_SharedEvent = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.llPurchase = New System.Windows.Forms.LinkLabel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.llSupportMail = New System.Windows.Forms.LinkLabel()
        Me.llInfoMail = New System.Windows.Forms.LinkLabel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.llHSWeb = New System.Windows.Forms.LinkLabel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(4, 152)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(172, 40)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 7
        Me.PictureBox1.TabStop = False
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.btn_View_CS_IPCClientServer)
        Me.TabPage1.Controls.Add(Me.btn_View_VB_IPCClientServer)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.TextBox1)
        Me.TabPage1.Controls.Add(Me.btn_Run_IPCClient)
        Me.TabPage1.Controls.Add(Me.btn_Run_IPCServer)
        Me.TabPage1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(558, 116)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Interprocess communication"
        '
        'btn_View_CS_IPCClientServer
        '
        Me.btn_View_CS_IPCClientServer.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.btn_View_CS_IPCClientServer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_View_CS_IPCClientServer.Location = New System.Drawing.Point(380, 52)
        Me.btn_View_CS_IPCClientServer.Name = "btn_View_CS_IPCClientServer"
        Me.btn_View_CS_IPCClientServer.Size = New System.Drawing.Size(60, 52)
        Me.btn_View_CS_IPCClientServer.TabIndex = 3
        Me.btn_View_CS_IPCClientServer.Text = "C#"
        '
        'btn_View_VB_IPCClientServer
        '
        Me.btn_View_VB_IPCClientServer.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.btn_View_VB_IPCClientServer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_View_VB_IPCClientServer.Location = New System.Drawing.Point(448, 52)
        Me.btn_View_VB_IPCClientServer.Name = "btn_View_VB_IPCClientServer"
        Me.btn_View_VB_IPCClientServer.Size = New System.Drawing.Size(60, 52)
        Me.btn_View_VB_IPCClientServer.TabIndex = 7
        Me.btn_View_VB_IPCClientServer.Text = "VB.NET"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label2.Location = New System.Drawing.Point(188, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(184, 52)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "View samples source code:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Location = New System.Drawing.Point(4, 8)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(550, 36)
        Me.TextBox1.TabIndex = 0
        Me.TextBox1.Text = "Try to run 'IPC Server sample' and number of instances of 'IPC Client sample' app" & _
            "lications." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Each sample (IPCServer / IPCClient)  will be started" & _
            " as separated process."
        '
        'btn_Run_IPCClient
        '
        Me.btn_Run_IPCClient.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Run_IPCClient.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btn_Run_IPCClient.Location = New System.Drawing.Point(16, 80)
        Me.btn_Run_IPCClient.Name = "btn_Run_IPCClient"
        Me.btn_Run_IPCClient.Size = New System.Drawing.Size(156, 28)
        Me.btn_Run_IPCClient.TabIndex = 2
        Me.btn_Run_IPCClient.Text = "Run IPC Client sample"
        '
        'btn_Run_IPCServer
        '
        Me.btn_Run_IPCServer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Run_IPCServer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btn_Run_IPCServer.Location = New System.Drawing.Point(16, 48)
        Me.btn_Run_IPCServer.Name = "btn_Run_IPCServer"
        Me.btn_Run_IPCServer.Size = New System.Drawing.Size(156, 28)
        Me.btn_Run_IPCServer.TabIndex = 1
        Me.btn_Run_IPCServer.Text = "Run IPC Server sample"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.btn_View_CS_SharedMemory)
        Me.TabPage2.Controls.Add(Me.btn_View_VB_SharedMemory)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.TextBox2)
        Me.TabPage2.Controls.Add(Me.btn_Run_SharedMemory)
        Me.TabPage2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(558, 116)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Shared memory"
        '
        'btn_View_CS_SharedMemory
        '
        Me.btn_View_CS_SharedMemory.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.btn_View_CS_SharedMemory.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_View_CS_SharedMemory.Location = New System.Drawing.Point(380, 52)
        Me.btn_View_CS_SharedMemory.Name = "btn_View_CS_SharedMemory"
        Me.btn_View_CS_SharedMemory.Size = New System.Drawing.Size(60, 52)
        Me.btn_View_CS_SharedMemory.TabIndex = 10
        Me.btn_View_CS_SharedMemory.Text = "C#"
        '
        'btn_View_VB_SharedMemory
        '
        Me.btn_View_VB_SharedMemory.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.btn_View_VB_SharedMemory.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_View_VB_SharedMemory.Location = New System.Drawing.Point(448, 52)
        Me.btn_View_VB_SharedMemory.Name = "btn_View_VB_SharedMemory"
        Me.btn_View_VB_SharedMemory.Size = New System.Drawing.Size(60, 52)
        Me.btn_View_VB_SharedMemory.TabIndex = 12
        Me.btn_View_VB_SharedMemory.Text = "VB.NET"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label3.Location = New System.Drawing.Point(188, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(184, 52)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "View samples source code:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox2
        '
        Me.TextBox2.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.TextBox2.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox2.Location = New System.Drawing.Point(4, 8)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox2.Size = New System.Drawing.Size(550, 36)
        Me.TextBox2.TabIndex = 8
        Me.TextBox2.Text = "Try to run number of SharedMemory sample applications and write/read shared value" & _
            "s from them." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Each Shared Memory sample will be started as" & _
            " separated process."
        '
        'btn_Run_SharedMemory
        '
        Me.btn_Run_SharedMemory.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Run_SharedMemory.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btn_Run_SharedMemory.Location = New System.Drawing.Point(16, 51)
        Me.btn_Run_SharedMemory.Name = "btn_Run_SharedMemory"
        Me.btn_Run_SharedMemory.Size = New System.Drawing.Size(156, 52)
        Me.btn_Run_SharedMemory.TabIndex = 9
        Me.btn_Run_SharedMemory.Text = "Run SharedMemory sample"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.btn_View_CS_SharedEvent)
        Me.TabPage3.Controls.Add(Me.btn_View_VB_SharedEvent)
        Me.TabPage3.Controls.Add(Me.Label14)
        Me.TabPage3.Controls.Add(Me.TextBox3)
        Me.TabPage3.Controls.Add(Me.btn_Run_SharedEvent)
        Me.TabPage3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(558, 116)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Signals (shared event)"
        '
        'btn_View_CS_SharedEvent
        '
        Me.btn_View_CS_SharedEvent.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.btn_View_CS_SharedEvent.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_View_CS_SharedEvent.Location = New System.Drawing.Point(380, 52)
        Me.btn_View_CS_SharedEvent.Name = "btn_View_CS_SharedEvent"
        Me.btn_View_CS_SharedEvent.Size = New System.Drawing.Size(60, 52)
        Me.btn_View_CS_SharedEvent.TabIndex = 15
        Me.btn_View_CS_SharedEvent.Text = "C#"
        '
        'btn_View_VB_SharedEvent
        '
        Me.btn_View_VB_SharedEvent.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.btn_View_VB_SharedEvent.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_View_VB_SharedEvent.Location = New System.Drawing.Point(448, 52)
        Me.btn_View_VB_SharedEvent.Name = "btn_View_VB_SharedEvent"
        Me.btn_View_VB_SharedEvent.Size = New System.Drawing.Size(60, 52)
        Me.btn_View_VB_SharedEvent.TabIndex = 17
        Me.btn_View_VB_SharedEvent.Text = "VB.NET"
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label14.Location = New System.Drawing.Point(188, 52)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(184, 52)
        Me.Label14.TabIndex = 16
        Me.Label14.Text = "View samples source code:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox3
        '
        Me.TextBox3.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.TextBox3.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox3.Location = New System.Drawing.Point(4, 8)
        Me.TextBox3.Multiline = True
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.ReadOnly = True
        Me.TextBox3.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox3.Size = New System.Drawing.Size(550, 36)
        Me.TextBox3.TabIndex = 13
        Me.TextBox3.Text = "Try to run number of SharedEvent sample applications and raise event from them." & _
            Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Each Shared Event sample will be started as separated pr" & _
            "ocess."
        '
        'btn_Run_SharedEvent
        '
        Me.btn_Run_SharedEvent.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Run_SharedEvent.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btn_Run_SharedEvent.Location = New System.Drawing.Point(16, 51)
        Me.btn_Run_SharedEvent.Name = "btn_Run_SharedEvent"
        Me.btn_Run_SharedEvent.Size = New System.Drawing.Size(156, 52)
        Me.btn_Run_SharedEvent.TabIndex = 14
        Me.btn_Run_SharedEvent.Text = "Run SharedEvent sample"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.TabControl1.HotTrack = True
        Me.TabControl1.ItemSize = New System.Drawing.Size(146, 18)
        Me.TabControl1.Location = New System.Drawing.Point(4, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(566, 142)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.llPurchase)
        Me.TabPage4.Controls.Add(Me.Label4)
        Me.TabPage4.Controls.Add(Me.Label1)
        Me.TabPage4.Controls.Add(Me.Label10)
        Me.TabPage4.Controls.Add(Me.Label11)
        Me.TabPage4.Controls.Add(Me.llSupportMail)
        Me.TabPage4.Controls.Add(Me.llInfoMail)
        Me.TabPage4.Controls.Add(Me.Label9)
        Me.TabPage4.Controls.Add(Me.Label8)
        Me.TabPage4.Controls.Add(Me.Label6)
        Me.TabPage4.Controls.Add(Me.llHSWeb)
        Me.TabPage4.Controls.Add(Me.Label5)
        Me.TabPage4.Controls.Add(Me.Label7)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(558, 116)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "  About HS.IPC "
        '
        'llPurchase
        '
        Me.llPurchase.ActiveLinkColor = System.Drawing.Color.Purple
        Me.llPurchase.BackColor = System.Drawing.SystemColors.Control
        Me.llPurchase.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.llPurchase.Location = New System.Drawing.Point(152, 94)
        Me.llPurchase.Name = "llPurchase"
        Me.llPurchase.Size = New System.Drawing.Size(220, 16)
        Me.llPurchase.TabIndex = 25
        Me.llPurchase.TabStop = True
        Me.llPurchase.Text = "www.ipc-vendor.example/purchase.asmx"
        Me.llPurchase.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.llPurchase.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label4.Location = New System.Drawing.Point(20, 21)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(132, 16)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "v.1.0.4 (Trial version)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.Location = New System.Drawing.Point(20, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(196, 16)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "HS.IPC library for .NET"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Location = New System.Drawing.Point(20, 78)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(360, 16)
        Me.Label10.TabIndex = 24
        Me.Label10.Text = "If you would like to purchase a license key for HS.IPC library,"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Location = New System.Drawing.Point(20, 94)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(360, 16)
        Me.Label11.TabIndex = 29
        Me.Label11.Text = "you can order it on-line at:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'llSupportMail
        '
        Me.llSupportMail.ActiveLinkColor = System.Drawing.Color.Purple
        Me.llSupportMail.BackColor = System.Drawing.SystemColors.Control
        Me.llSupportMail.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.llSupportMail.Location = New System.Drawing.Point(380, 56)
        Me.llSupportMail.Name = "llSupportMail"
        Me.llSupportMail.Size = New System.Drawing.Size(172, 16)
        Me.llSupportMail.TabIndex = 22
        Me.llSupportMail.TabStop = True
        Me.llSupportMail.Text = "support@ipc-vendor.example"
        Me.llSupportMail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.llSupportMail.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'llInfoMail
        '
        Me.llInfoMail.ActiveLinkColor = System.Drawing.Color.Purple
        Me.llInfoMail.BackColor = System.Drawing.SystemColors.Control
        Me.llInfoMail.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.llInfoMail.Location = New System.Drawing.Point(380, 40)
        Me.llInfoMail.Name = "llInfoMail"
        Me.llInfoMail.Size = New System.Drawing.Size(172, 16)
        Me.llInfoMail.TabIndex = 21
        Me.llInfoMail.TabStop = True
        Me.llInfoMail.Text = "info@ipc-vendor.example"
        Me.llInfoMail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.llInfoMail.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label9.Location = New System.Drawing.Point(328, 40)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(52, 16)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "E-mail:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label8.Location = New System.Drawing.Point(328, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(52, 16)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "Internet:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Location = New System.Drawing.Point(320, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(232, 16)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "For more information our contact points are:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'llHSWeb
        '
        Me.llHSWeb.ActiveLinkColor = System.Drawing.Color.Purple
        Me.llHSWeb.BackColor = System.Drawing.SystemColors.Control
        Me.llHSWeb.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.llHSWeb.Location = New System.Drawing.Point(380, 24)
        Me.llHSWeb.Name = "llHSWeb"
        Me.llHSWeb.Size = New System.Drawing.Size(172, 16)
        Me.llHSWeb.TabIndex = 17
        Me.llHSWeb.TabStop = True
        Me.llHSWeb.Text = "www.ipc-vendor.example"
        Me.llHSWeb.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.llHSWeb.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label5.Location = New System.Drawing.Point(20, 37)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(320, 16)
        Me.Label5.TabIndex = 28
        Me.Label5.Text = "Copyright © 2005 Northwind Labs"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.Location = New System.Drawing.Point(20, 62)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(360, 16)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "This is 15 days trial version of HS.IPC library for .NET"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label12.Location = New System.Drawing.Point(180, 160)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(100, 32)
        Me.Label12.TabIndex = 8
        Me.Label12.Text = ".IPC.dll"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label13.Location = New System.Drawing.Point(292, 168)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(276, 16)
        Me.Label13.TabIndex = 9
        Me.Label13.Text = "Interprocess Communication library for .NET"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(574, 197)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(580, 224)
        Me.MinimumSize = New System.Drawing.Size(580, 224)
        Me.Name = "FMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Northwind Labs IPC Samples (using: HS.IPC.dll for .NET)"
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btn_View_VB_IPCClientServer As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btn_View_CS_IPCClientServer As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btn_Run_IPCClient As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btn_Run_IPCServer As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btn_View_CS_SharedMemory As System.Windows.Forms.Button
    Friend WithEvents llPurchase As System.Windows.Forms.LinkLabel
    Friend WithEvents btn_View_VB_SharedMemory As System.Windows.Forms.Button
    Friend WithEvents llHSWeb As System.Windows.Forms.LinkLabel
    Friend WithEvents btn_Run_SharedMemory As System.Windows.Forms.Button
    Friend WithEvents llInfoMail As System.Windows.Forms.LinkLabel
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents llSupportMail As System.Windows.Forms.LinkLabel
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents btn_Run_SharedEvent As System.Windows.Forms.Button
    Friend WithEvents btn_View_CS_SharedEvent As System.Windows.Forms.Button
    Friend WithEvents btn_View_VB_SharedEvent As System.Windows.Forms.Button

End Class
