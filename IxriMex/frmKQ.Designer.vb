<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmKQ
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmKQ))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.DeptName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.eID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.eName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CardID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.KQTIME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Post = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.KQJID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NSign = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.PanelPhoto = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.NaLabel1 = New System.Windows.Forms.Label()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.NaLabel2 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.FRGBox = New System.Windows.Forms.GroupBox()
        Me.ComboBoxM4 = New System.Windows.Forms.ComboBox()
        Me.cmdResetM = New System.Windows.Forms.Button()
        Me.cmdMcuEnroll = New System.Windows.Forms.Button()
        Me.cmdInitM = New System.Windows.Forms.Button()
        Me.cmdSetMcu = New System.Windows.Forms.Button()
        Me.cmdMcuTest = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ComboBoxM6 = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ComboBoxM9 = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ComboBoxM8 = New System.Windows.Forms.ComboBox()
        Me.ComboBoxM7 = New System.Windows.Forms.ComboBox()
        Me.CheckBoxM1 = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ComboBoxM5 = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ComboBoxM3 = New System.Windows.Forms.ComboBox()
        Me.LabelM3 = New System.Windows.Forms.Label()
        Me.ComboBoxM2 = New System.Windows.Forms.ComboBox()
        Me.ComboBoxM1 = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.TempMid = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.PortTextBox2 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PortTextBox1 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SevNotify = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ServerMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemServer = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemClient = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelPhoto.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.FRGBox.SuspendLayout()
        Me.ServerMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(949, 698)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.DataGridView1)
        Me.TabPage1.Controls.Add(Me.Splitter1)
        Me.TabPage1.Controls.Add(Me.PanelPhoto)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Size = New System.Drawing.Size(941, 669)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "记录显示"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DeptName, Me.eID, Me.eName, Me.CardID, Me.KQTIME, Me.Post, Me.KQJID, Me.NSign})
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Location = New System.Drawing.Point(4, 436)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersWidth = 20
        Me.DataGridView1.RowTemplate.Height = 18
        Me.DataGridView1.Size = New System.Drawing.Size(933, 229)
        Me.DataGridView1.TabIndex = 1
        '
        'DeptName
        '
        Me.DeptName.HeaderText = "部门"
        Me.DeptName.Name = "DeptName"
        Me.DeptName.ReadOnly = True
        Me.DeptName.Width = 90
        '
        'eID
        '
        Me.eID.HeaderText = "编号"
        Me.eID.Name = "eID"
        Me.eID.ReadOnly = True
        Me.eID.Width = 70
        '
        'eName
        '
        Me.eName.HeaderText = "姓名"
        Me.eName.Name = "eName"
        Me.eName.ReadOnly = True
        Me.eName.Width = 90
        '
        'CardID
        '
        Me.CardID.HeaderText = "卡号"
        Me.CardID.Name = "CardID"
        Me.CardID.ReadOnly = True
        Me.CardID.Width = 80
        '
        'KQTIME
        '
        Me.KQTIME.HeaderText = "时间"
        Me.KQTIME.Name = "KQTIME"
        Me.KQTIME.ReadOnly = True
        Me.KQTIME.Width = 160
        '
        'Post
        '
        Me.Post.HeaderText = "职务"
        Me.Post.Name = "Post"
        Me.Post.ReadOnly = True
        Me.Post.Width = 80
        '
        'KQJID
        '
        Me.KQJID.HeaderText = "机号"
        Me.KQJID.Name = "KQJID"
        Me.KQJID.ReadOnly = True
        Me.KQJID.Width = 60
        '
        'NSign
        '
        Me.NSign.HeaderText = "标识"
        Me.NSign.Name = "NSign"
        Me.NSign.ReadOnly = True
        Me.NSign.Width = 60
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(4, 435)
        Me.Splitter1.Margin = New System.Windows.Forms.Padding(4)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(933, 1)
        Me.Splitter1.TabIndex = 4
        Me.Splitter1.TabStop = False
        '
        'PanelPhoto
        '
        Me.PanelPhoto.Controls.Add(Me.SplitContainer1)
        Me.PanelPhoto.Controls.Add(Me.SplitContainer2)
        Me.PanelPhoto.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelPhoto.Location = New System.Drawing.Point(4, 4)
        Me.PanelPhoto.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelPhoto.Name = "PanelPhoto"
        Me.PanelPhoto.Size = New System.Drawing.Size(933, 431)
        Me.PanelPhoto.TabIndex = 3
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(4)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.PictureBox1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.NaLabel1)
        Me.SplitContainer1.Size = New System.Drawing.Size(472, 431)
        Me.SplitContainer1.SplitterDistance = 387
        Me.SplitContainer1.SplitterWidth = 5
        Me.SplitContainer1.TabIndex = 2
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(472, 387)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'NaLabel1
        '
        Me.NaLabel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.NaLabel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NaLabel1.Font = New System.Drawing.Font("宋体", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NaLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.NaLabel1.Location = New System.Drawing.Point(0, 0)
        Me.NaLabel1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.NaLabel1.Name = "NaLabel1"
        Me.NaLabel1.Size = New System.Drawing.Size(472, 39)
        Me.NaLabel1.TabIndex = 0
        Me.NaLabel1.Text = "Name"
        Me.NaLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Right
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(472, 0)
        Me.SplitContainer2.Margin = New System.Windows.Forms.Padding(4)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.PictureBox2)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.NaLabel2)
        Me.SplitContainer2.Size = New System.Drawing.Size(461, 431)
        Me.SplitContainer2.SplitterDistance = 387
        Me.SplitContainer2.SplitterWidth = 5
        Me.SplitContainer2.TabIndex = 3
        '
        'PictureBox2
        '
        Me.PictureBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(461, 387)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 1
        Me.PictureBox2.TabStop = False
        '
        'NaLabel2
        '
        Me.NaLabel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.NaLabel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NaLabel2.Font = New System.Drawing.Font("宋体", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NaLabel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.NaLabel2.Location = New System.Drawing.Point(0, 0)
        Me.NaLabel2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.NaLabel2.Name = "NaLabel2"
        Me.NaLabel2.Size = New System.Drawing.Size(461, 39)
        Me.NaLabel2.TabIndex = 1
        Me.NaLabel2.Text = "Name"
        Me.NaLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ListView1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage2.Size = New System.Drawing.Size(941, 669)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "机器列表"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ListView1.Location = New System.Drawing.Point(4, 4)
        Me.ListView1.Margin = New System.Windows.Forms.Padding(4)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(933, 661)
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.List
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Icon.ico")
        Me.ImageList1.Images.SetKeyName(1, "FRServer.ico")
        Me.ImageList1.Images.SetKeyName(2, "Shell32 224.ico")
        Me.ImageList1.Images.SetKeyName(3, "Shell32 234.ico")
        Me.ImageList1.Images.SetKeyName(4, "Shell32 110.ico")
        Me.ImageList1.Images.SetKeyName(5, "Shell32 016.ico")
        Me.ImageList1.Images.SetKeyName(6, "Shell32 138.ico")
        Me.ImageList1.Images.SetKeyName(7, "Shell32 177.ico")
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.TextBox1)
        Me.TabPage3.Controls.Add(Me.Label11)
        Me.TabPage3.Controls.Add(Me.CheckBox6)
        Me.TabPage3.Controls.Add(Me.CheckBox5)
        Me.TabPage3.Controls.Add(Me.CheckBox3)
        Me.TabPage3.Controls.Add(Me.CheckBox4)
        Me.TabPage3.Controls.Add(Me.FRGBox)
        Me.TabPage3.Controls.Add(Me.Button4)
        Me.TabPage3.Controls.Add(Me.CheckBox2)
        Me.TabPage3.Controls.Add(Me.CheckBox1)
        Me.TabPage3.Controls.Add(Me.TempMid)
        Me.TabPage3.Controls.Add(Me.Label3)
        Me.TabPage3.Controls.Add(Me.Button3)
        Me.TabPage3.Controls.Add(Me.Button2)
        Me.TabPage3.Controls.Add(Me.Button1)
        Me.TabPage3.Controls.Add(Me.PortTextBox2)
        Me.TabPage3.Controls.Add(Me.Label2)
        Me.TabPage3.Controls.Add(Me.PortTextBox1)
        Me.TabPage3.Controls.Add(Me.Label1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 25)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage3.Size = New System.Drawing.Size(941, 669)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "参数设置"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Checked = True
        Me.CheckBox6.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox6.Location = New System.Drawing.Point(284, 102)
        Me.CheckBox6.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(119, 19)
        Me.CheckBox6.TabIndex = 20
        Me.CheckBox6.Text = "全屏显示相片"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(24, 180)
        Me.CheckBox5.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(209, 19)
        Me.CheckBox5.TabIndex = 19
        Me.CheckBox5.Text = "服务器上读取名单，不注册"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(24, 258)
        Me.CheckBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(149, 19)
        Me.CheckBox3.TabIndex = 18
        Me.CheckBox3.Text = "保存定位经纬坐标"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Checked = True
        Me.CheckBox4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox4.Location = New System.Drawing.Point(24, 219)
        Me.CheckBox4.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(164, 19)
        Me.CheckBox4.TabIndex = 17
        Me.CheckBox4.Text = "名单自动注册到机器"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'FRGBox
        '
        Me.FRGBox.Controls.Add(Me.ComboBoxM4)
        Me.FRGBox.Controls.Add(Me.cmdResetM)
        Me.FRGBox.Controls.Add(Me.cmdMcuEnroll)
        Me.FRGBox.Controls.Add(Me.cmdInitM)
        Me.FRGBox.Controls.Add(Me.cmdSetMcu)
        Me.FRGBox.Controls.Add(Me.cmdMcuTest)
        Me.FRGBox.Controls.Add(Me.Label10)
        Me.FRGBox.Controls.Add(Me.ComboBoxM6)
        Me.FRGBox.Controls.Add(Me.Label7)
        Me.FRGBox.Controls.Add(Me.ComboBoxM9)
        Me.FRGBox.Controls.Add(Me.Label6)
        Me.FRGBox.Controls.Add(Me.ComboBoxM8)
        Me.FRGBox.Controls.Add(Me.ComboBoxM7)
        Me.FRGBox.Controls.Add(Me.CheckBoxM1)
        Me.FRGBox.Controls.Add(Me.Label8)
        Me.FRGBox.Controls.Add(Me.ComboBoxM5)
        Me.FRGBox.Controls.Add(Me.Label9)
        Me.FRGBox.Controls.Add(Me.ComboBoxM3)
        Me.FRGBox.Controls.Add(Me.LabelM3)
        Me.FRGBox.Controls.Add(Me.ComboBoxM2)
        Me.FRGBox.Controls.Add(Me.ComboBoxM1)
        Me.FRGBox.Controls.Add(Me.Label4)
        Me.FRGBox.Controls.Add(Me.Label5)
        Me.FRGBox.Location = New System.Drawing.Point(24, 310)
        Me.FRGBox.Margin = New System.Windows.Forms.Padding(4)
        Me.FRGBox.Name = "FRGBox"
        Me.FRGBox.Padding = New System.Windows.Forms.Padding(4)
        Me.FRGBox.Size = New System.Drawing.Size(785, 331)
        Me.FRGBox.TabIndex = 15
        Me.FRGBox.TabStop = False
        Me.FRGBox.Text = "连接设置"
        '
        'ComboBoxM4
        '
        Me.ComboBoxM4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.ComboBoxM4.FormattingEnabled = True
        Me.ComboBoxM4.Items.AddRange(New Object() {"4800", "9600", "19200", "115200"})
        Me.ComboBoxM4.Location = New System.Drawing.Point(115, 75)
        Me.ComboBoxM4.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboBoxM4.Name = "ComboBoxM4"
        Me.ComboBoxM4.Size = New System.Drawing.Size(419, 26)
        Me.ComboBoxM4.TabIndex = 54
        '
        'cmdResetM
        '
        Me.cmdResetM.Location = New System.Drawing.Point(436, 282)
        Me.cmdResetM.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdResetM.Name = "cmdResetM"
        Me.cmdResetM.Size = New System.Drawing.Size(261, 39)
        Me.cmdResetM.TabIndex = 53
        Me.cmdResetM.Text = "重启机器"
        Me.cmdResetM.UseVisualStyleBackColor = True
        '
        'cmdMcuEnroll
        '
        Me.cmdMcuEnroll.Location = New System.Drawing.Point(60, 282)
        Me.cmdMcuEnroll.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdMcuEnroll.Name = "cmdMcuEnroll"
        Me.cmdMcuEnroll.Size = New System.Drawing.Size(261, 39)
        Me.cmdMcuEnroll.TabIndex = 52
        Me.cmdMcuEnroll.Text = "注册到服务器机器列表中"
        Me.cmdMcuEnroll.UseVisualStyleBackColor = True
        '
        'cmdInitM
        '
        Me.cmdInitM.Location = New System.Drawing.Point(436, 235)
        Me.cmdInitM.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdInitM.Name = "cmdInitM"
        Me.cmdInitM.Size = New System.Drawing.Size(261, 39)
        Me.cmdInitM.TabIndex = 51
        Me.cmdInitM.Text = "机器初始化"
        Me.cmdInitM.UseVisualStyleBackColor = True
        '
        'cmdSetMcu
        '
        Me.cmdSetMcu.Location = New System.Drawing.Point(60, 235)
        Me.cmdSetMcu.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdSetMcu.Name = "cmdSetMcu"
        Me.cmdSetMcu.Size = New System.Drawing.Size(261, 39)
        Me.cmdSetMcu.TabIndex = 50
        Me.cmdSetMcu.Text = "设置到机器"
        Me.cmdSetMcu.UseVisualStyleBackColor = True
        '
        'cmdMcuTest
        '
        Me.cmdMcuTest.Location = New System.Drawing.Point(577, 45)
        Me.cmdMcuTest.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdMcuTest.Name = "cmdMcuTest"
        Me.cmdMcuTest.Size = New System.Drawing.Size(120, 48)
        Me.cmdMcuTest.TabIndex = 49
        Me.cmdMcuTest.Text = "连接测试"
        Me.cmdMcuTest.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(277, 135)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(37, 15)
        Me.Label10.TabIndex = 48
        Me.Label10.Text = "网关"
        '
        'ComboBoxM6
        '
        Me.ComboBoxM6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.ComboBoxM6.FormattingEnabled = True
        Me.ComboBoxM6.Location = New System.Drawing.Point(325, 131)
        Me.ComboBoxM6.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboBoxM6.Name = "ComboBoxM6"
        Me.ComboBoxM6.Size = New System.Drawing.Size(145, 28)
        Me.ComboBoxM6.TabIndex = 47
        Me.ComboBoxM6.Text = "0.0.0.0"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(291, 184)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(82, 15)
        Me.Label7.TabIndex = 46
        Me.Label7.Text = "服务器端口"
        '
        'ComboBoxM9
        '
        Me.ComboBoxM9.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.ComboBoxM9.FormattingEnabled = True
        Me.ComboBoxM9.Location = New System.Drawing.Point(401, 179)
        Me.ComboBoxM9.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboBoxM9.Name = "ComboBoxM9"
        Me.ComboBoxM9.Size = New System.Drawing.Size(115, 28)
        Me.ComboBoxM9.TabIndex = 45
        Me.ComboBoxM9.Text = "8788"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(20, 184)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(68, 15)
        Me.Label6.TabIndex = 44
        Me.Label6.Text = "服务器IP"
        '
        'ComboBoxM8
        '
        Me.ComboBoxM8.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.ComboBoxM8.FormattingEnabled = True
        Me.ComboBoxM8.Location = New System.Drawing.Point(115, 179)
        Me.ComboBoxM8.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboBoxM8.Name = "ComboBoxM8"
        Me.ComboBoxM8.Size = New System.Drawing.Size(151, 28)
        Me.ComboBoxM8.TabIndex = 43
        Me.ComboBoxM8.Text = "0.0.0.0"
        '
        'ComboBoxM7
        '
        Me.ComboBoxM7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.ComboBoxM7.FormattingEnabled = True
        Me.ComboBoxM7.Location = New System.Drawing.Point(575, 131)
        Me.ComboBoxM7.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboBoxM7.Name = "ComboBoxM7"
        Me.ComboBoxM7.Size = New System.Drawing.Size(117, 28)
        Me.ComboBoxM7.TabIndex = 42
        Me.ComboBoxM7.Text = "000000"
        '
        'CheckBoxM1
        '
        Me.CheckBoxM1.AutoSize = True
        Me.CheckBoxM1.Checked = True
        Me.CheckBoxM1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxM1.Location = New System.Drawing.Point(541, 181)
        Me.CheckBoxM1.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxM1.Name = "CheckBoxM1"
        Me.CheckBoxM1.Size = New System.Drawing.Size(145, 19)
        Me.CheckBoxM1.TabIndex = 41
        Me.CheckBoxM1.Text = "自动IP\GPRS机器"
        Me.CheckBoxM1.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(39, 135)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(53, 15)
        Me.Label8.TabIndex = 40
        Me.Label8.Text = "本机IP"
        '
        'ComboBoxM5
        '
        Me.ComboBoxM5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.ComboBoxM5.Enabled = False
        Me.ComboBoxM5.FormattingEnabled = True
        Me.ComboBoxM5.Location = New System.Drawing.Point(115, 131)
        Me.ComboBoxM5.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboBoxM5.Name = "ComboBoxM5"
        Me.ComboBoxM5.Size = New System.Drawing.Size(151, 28)
        Me.ComboBoxM5.TabIndex = 39
        Me.ComboBoxM5.Text = "0.0.0.0"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(485, 135)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(67, 15)
        Me.Label9.TabIndex = 38
        Me.Label9.Text = "连接密码"
        '
        'ComboBoxM3
        '
        Me.ComboBoxM3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxM3.FormattingEnabled = True
        Me.ComboBoxM3.Items.AddRange(New Object() {"4800", "9600", "19200", "115200"})
        Me.ComboBoxM3.Location = New System.Drawing.Point(115, 76)
        Me.ComboBoxM3.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboBoxM3.Name = "ComboBoxM3"
        Me.ComboBoxM3.Size = New System.Drawing.Size(419, 23)
        Me.ComboBoxM3.TabIndex = 13
        '
        'LabelM3
        '
        Me.LabelM3.AutoSize = True
        Me.LabelM3.Location = New System.Drawing.Point(39, 81)
        Me.LabelM3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelM3.Name = "LabelM3"
        Me.LabelM3.Size = New System.Drawing.Size(52, 15)
        Me.LabelM3.TabIndex = 12
        Me.LabelM3.Text = "波特率"
        '
        'ComboBoxM2
        '
        Me.ComboBoxM2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxM2.FormattingEnabled = True
        Me.ComboBoxM2.Location = New System.Drawing.Point(356, 28)
        Me.ComboBoxM2.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboBoxM2.Name = "ComboBoxM2"
        Me.ComboBoxM2.Size = New System.Drawing.Size(175, 23)
        Me.ComboBoxM2.TabIndex = 11
        '
        'ComboBoxM1
        '
        Me.ComboBoxM1.FormattingEnabled = True
        Me.ComboBoxM1.Location = New System.Drawing.Point(115, 28)
        Me.ComboBoxM1.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboBoxM1.Name = "ComboBoxM1"
        Me.ComboBoxM1.Size = New System.Drawing.Size(141, 23)
        Me.ComboBoxM1.TabIndex = 10
        Me.ComboBoxM1.Text = "3"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(268, 32)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 15)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "连接方式"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(57, 32)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(37, 15)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "机号"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(679, 211)
        Me.Button4.Margin = New System.Windows.Forms.Padding(4)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(131, 50)
        Me.Button4.TabIndex = 13
        Me.Button4.Text = "Button4"
        Me.Button4.UseVisualStyleBackColor = True
        Me.Button4.Visible = False
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(24, 141)
        Me.CheckBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(89, 19)
        Me.CheckBox2.TabIndex = 11
        Me.CheckBox2.Text = "开机自启"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(23, 102)
        Me.CheckBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(149, 19)
        Me.CheckBox1.TabIndex = 10
        Me.CheckBox1.Text = "起动后最小化窗口"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'TempMid
        '
        Me.TempMid.Location = New System.Drawing.Point(131, 59)
        Me.TempMid.Margin = New System.Windows.Forms.Padding(4)
        Me.TempMid.Name = "TempMid"
        Me.TempMid.Size = New System.Drawing.Size(129, 25)
        Me.TempMid.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 69)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(97, 15)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "临时使用机号"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(653, 105)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(207, 29)
        Me.Button3.TabIndex = 7
        Me.Button3.Text = "重新导入相片"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(653, 60)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(207, 29)
        Me.Button2.TabIndex = 6
        Me.Button2.Text = "刷新人员信息"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(653, 15)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(207, 29)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "重新启动服务"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'PortTextBox2
        '
        Me.PortTextBox2.Enabled = False
        Me.PortTextBox2.Location = New System.Drawing.Point(411, 15)
        Me.PortTextBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.PortTextBox2.Name = "PortTextBox2"
        Me.PortTextBox2.Size = New System.Drawing.Size(129, 25)
        Me.PortTextBox2.TabIndex = 3
        Me.PortTextBox2.Text = "8789"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(284, 26)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 15)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "客户端服务端口"
        '
        'PortTextBox1
        '
        Me.PortTextBox1.Location = New System.Drawing.Point(131, 15)
        Me.PortTextBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PortTextBox1.Name = "PortTextBox1"
        Me.PortTextBox1.Size = New System.Drawing.Size(129, 25)
        Me.PortTextBox1.TabIndex = 0
        Me.PortTextBox1.Text = "8788"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 26)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 15)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "机器服务端口"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'SevNotify
        '
        Me.SevNotify.ContextMenuStrip = Me.ServerMenu
        Me.SevNotify.Icon = CType(resources.GetObject("SevNotify.Icon"), System.Drawing.Icon)
        Me.SevNotify.Text = "FR在线服务"
        Me.SevNotify.Visible = True
        '
        'ServerMenu
        '
        Me.ServerMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemServer, Me.ToolStripMenuItem1, Me.ToolStripMenuItemClient, Me.ToolStripMenuItem2, Me.ToolStripMenuItemExit})
        Me.ServerMenu.Name = "ContextMenuStrip1"
        Me.ServerMenu.ShowImageMargin = False
        Me.ServerMenu.Size = New System.Drawing.Size(164, 88)
        '
        'ToolStripMenuItemServer
        '
        Me.ToolStripMenuItemServer.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ToolStripMenuItemServer.Name = "ToolStripMenuItemServer"
        Me.ToolStripMenuItemServer.Size = New System.Drawing.Size(163, 24)
        Me.ToolStripMenuItemServer.Text = "打开服务器窗口"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(160, 6)
        '
        'ToolStripMenuItemClient
        '
        Me.ToolStripMenuItemClient.Name = "ToolStripMenuItemClient"
        Me.ToolStripMenuItemClient.Size = New System.Drawing.Size(163, 24)
        Me.ToolStripMenuItemClient.Text = "启动客户端"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(160, 6)
        '
        'ToolStripMenuItemExit
        '
        Me.ToolStripMenuItemExit.Name = "ToolStripMenuItemExit"
        Me.ToolStripMenuItemExit.Size = New System.Drawing.Size(163, 24)
        Me.ToolStripMenuItemExit.Text = "退出&X"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(411, 59)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(129, 25)
        Me.TextBox1.TabIndex = 21
        Me.TextBox1.Text = "0"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(305, 69)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(91, 15)
        Me.Label11.TabIndex = 22
        Me.Label11.Text = "数据UDP转发"
        '
        'frmKQ
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(949, 698)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmKQ"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FR在线管理"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelPhoto.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.FRGBox.ResumeLayout(False)
        Me.FRGBox.PerformLayout()
        Me.ServerMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents PortTextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PortTextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents DeptName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents eID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents eName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CardID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents KQTIME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Post As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents KQJID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NSign As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents SevNotify As System.Windows.Forms.NotifyIcon
    Public WithEvents ServerMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItemServer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemClient As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents TempMid As System.Windows.Forms.TextBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents FRGBox As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBoxM4 As System.Windows.Forms.ComboBox
    Friend WithEvents cmdResetM As System.Windows.Forms.Button
    Friend WithEvents cmdMcuEnroll As System.Windows.Forms.Button
    Friend WithEvents cmdInitM As System.Windows.Forms.Button
    Friend WithEvents cmdSetMcu As System.Windows.Forms.Button
    Friend WithEvents cmdMcuTest As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxM6 As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxM9 As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxM8 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxM7 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxM1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxM5 As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxM3 As System.Windows.Forms.ComboBox
    Friend WithEvents LabelM3 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxM2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxM1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents PanelPhoto As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents NaLabel1 As System.Windows.Forms.Label
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents NaLabel2 As System.Windows.Forms.Label
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Public WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label

End Class
