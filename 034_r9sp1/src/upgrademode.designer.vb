Partial Class upgrademode
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(upgrademode))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.dbcapturelicencefound = New System.Windows.Forms.TextBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.dbarchivelicencefoundtb = New System.Windows.Forms.TextBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.dbcapturefound = New System.Windows.Forms.TextBox()
        Me.faxinglicencefoundtb = New System.Windows.Forms.TextBox()
        Me.dbarchivefound = New System.Windows.Forms.TextBox()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.faxingfound = New System.Windows.Forms.TextBox()
        Me.maillicencefoundtb = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.mailfoundtb = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.upgradenextbutton = New System.Windows.Forms.Button()
        Me.closebutton = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.newlicencebrowse = New System.Windows.Forms.Button()
        Me.licencelocation = New System.Windows.Forms.TextBox()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.backbutton = New System.Windows.Forms.Button()
        Me.PictureBox10 = New System.Windows.Forms.PictureBox()
        Me.folderpcd = New System.Windows.Forms.GroupBox()
        Me.folderpoolpwd = New System.Windows.Forms.TextBox()
        Me.folderpooluser = New System.Windows.Forms.TextBox()
        Me.folderlang = New System.Windows.Forms.TextBox()
        Me.folderfoldertb = New System.Windows.Forms.TextBox()
        Me.folderaliasname = New System.Windows.Forms.TextBox()
        Me.langcbbox = New System.Windows.Forms.ComboBox()
        Me.poolaliaspass = New System.Windows.Forms.TextBox()
        Me.poolaliascb = New System.Windows.Forms.ComboBox()
        Me.poolaliasuser = New System.Windows.Forms.TextBox()
        Me.poolaliasname = New System.Windows.Forms.TextBox()
        Me.solugb = New System.Windows.Forms.GroupBox()
        Me.browseforsollutionsxml = New System.Windows.Forms.Button()
        Me.solutionsxmltb = New System.Windows.Forms.TextBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.foldersxmltb = New System.Windows.Forms.TextBox()
        Me.x3webservername = New System.Windows.Forms.TextBox()
        Me.x3webserverport = New System.Windows.Forms.TextBox()
        Me.x3printservername = New System.Windows.Forms.TextBox()
        Me.x3printserverport = New System.Windows.Forms.TextBox()
        Me.actualinstalldir = New System.Windows.Forms.TextBox()
        Me.updatedtb = New System.Windows.Forms.TextBox()
        Me.dbwebqdotini = New System.Windows.Forms.TextBox()
        Me.r10installedalready = New System.Windows.Forms.TextBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.folderpcd.SuspendLayout()
        Me.solugb.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(540, 119)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 6
        Me.PictureBox1.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.PictureBox6)
        Me.GroupBox1.Controls.Add(Me.PictureBox5)
        Me.GroupBox1.Controls.Add(Me.dbcapturelicencefound)
        Me.GroupBox1.Controls.Add(Me.PictureBox4)
        Me.GroupBox1.Controls.Add(Me.PictureBox7)
        Me.GroupBox1.Controls.Add(Me.PictureBox3)
        Me.GroupBox1.Controls.Add(Me.dbarchivelicencefoundtb)
        Me.GroupBox1.Controls.Add(Me.PictureBox2)
        Me.GroupBox1.Controls.Add(Me.PictureBox8)
        Me.GroupBox1.Controls.Add(Me.dbcapturefound)
        Me.GroupBox1.Controls.Add(Me.faxinglicencefoundtb)
        Me.GroupBox1.Controls.Add(Me.dbarchivefound)
        Me.GroupBox1.Controls.Add(Me.PictureBox9)
        Me.GroupBox1.Controls.Add(Me.faxingfound)
        Me.GroupBox1.Controls.Add(Me.maillicencefoundtb)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.mailfoundtb)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 459)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(540, 163)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(329, 16)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(75, 13)
        Me.Label10.TabIndex = 17
        Me.Label10.Text = "New Licences"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(113, 16)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(94, 13)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Current Installation"
        '
        'PictureBox6
        '
        Me.PictureBox6.BackgroundImage = CType(resources.GetObject("PictureBox6.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox6.Location = New System.Drawing.Point(438, 119)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox6.TabIndex = 15
        Me.PictureBox6.TabStop = False
        '
        'PictureBox5
        '
        Me.PictureBox5.BackgroundImage = CType(resources.GetObject("PictureBox5.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox5.Location = New System.Drawing.Point(222, 119)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox5.TabIndex = 11
        Me.PictureBox5.TabStop = False
        '
        'dbcapturelicencefound
        '
        Me.dbcapturelicencefound.Enabled = False
        Me.dbcapturelicencefound.Location = New System.Drawing.Point(332, 119)
        Me.dbcapturelicencefound.Name = "dbcapturelicencefound"
        Me.dbcapturelicencefound.Size = New System.Drawing.Size(100, 20)
        Me.dbcapturelicencefound.TabIndex = 15
        '
        'PictureBox4
        '
        Me.PictureBox4.BackgroundImage = CType(resources.GetObject("PictureBox4.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox4.Location = New System.Drawing.Point(222, 93)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox4.TabIndex = 10
        Me.PictureBox4.TabStop = False
        '
        'PictureBox7
        '
        Me.PictureBox7.BackgroundImage = CType(resources.GetObject("PictureBox7.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox7.Location = New System.Drawing.Point(438, 93)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox7.TabIndex = 14
        Me.PictureBox7.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.BackgroundImage = CType(resources.GetObject("PictureBox3.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox3.Location = New System.Drawing.Point(222, 67)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox3.TabIndex = 9
        Me.PictureBox3.TabStop = False
        '
        'dbarchivelicencefoundtb
        '
        Me.dbarchivelicencefoundtb.Enabled = False
        Me.dbarchivelicencefoundtb.Location = New System.Drawing.Point(332, 93)
        Me.dbarchivelicencefoundtb.Name = "dbarchivelicencefoundtb"
        Me.dbarchivelicencefoundtb.Size = New System.Drawing.Size(100, 20)
        Me.dbarchivelicencefoundtb.TabIndex = 14
        '
        'PictureBox2
        '
        Me.PictureBox2.BackgroundImage = CType(resources.GetObject("PictureBox2.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox2.Location = New System.Drawing.Point(222, 41)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox2.TabIndex = 8
        Me.PictureBox2.TabStop = False
        '
        'PictureBox8
        '
        Me.PictureBox8.BackgroundImage = CType(resources.GetObject("PictureBox8.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox8.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox8.Location = New System.Drawing.Point(438, 67)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox8.TabIndex = 13
        Me.PictureBox8.TabStop = False
        '
        'dbcapturefound
        '
        Me.dbcapturefound.Enabled = False
        Me.dbcapturefound.Location = New System.Drawing.Point(116, 119)
        Me.dbcapturefound.Name = "dbcapturefound"
        Me.dbcapturefound.Size = New System.Drawing.Size(100, 20)
        Me.dbcapturefound.TabIndex = 7
        '
        'faxinglicencefoundtb
        '
        Me.faxinglicencefoundtb.Enabled = False
        Me.faxinglicencefoundtb.Location = New System.Drawing.Point(332, 67)
        Me.faxinglicencefoundtb.Name = "faxinglicencefoundtb"
        Me.faxinglicencefoundtb.Size = New System.Drawing.Size(100, 20)
        Me.faxinglicencefoundtb.TabIndex = 13
        '
        'dbarchivefound
        '
        Me.dbarchivefound.Enabled = False
        Me.dbarchivefound.Location = New System.Drawing.Point(116, 93)
        Me.dbarchivefound.Name = "dbarchivefound"
        Me.dbarchivefound.Size = New System.Drawing.Size(100, 20)
        Me.dbarchivefound.TabIndex = 6
        '
        'PictureBox9
        '
        Me.PictureBox9.BackgroundImage = CType(resources.GetObject("PictureBox9.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox9.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox9.Location = New System.Drawing.Point(438, 41)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox9.TabIndex = 12
        Me.PictureBox9.TabStop = False
        '
        'faxingfound
        '
        Me.faxingfound.Enabled = False
        Me.faxingfound.Location = New System.Drawing.Point(116, 67)
        Me.faxingfound.Name = "faxingfound"
        Me.faxingfound.Size = New System.Drawing.Size(100, 20)
        Me.faxingfound.TabIndex = 5
        '
        'maillicencefoundtb
        '
        Me.maillicencefoundtb.Enabled = False
        Me.maillicencefoundtb.Location = New System.Drawing.Point(332, 41)
        Me.maillicencefoundtb.Name = "maillicencefoundtb"
        Me.maillicencefoundtb.Size = New System.Drawing.Size(100, 20)
        Me.maillicencefoundtb.TabIndex = 12
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(302, 122)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 13)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "PIA"
        '
        'mailfoundtb
        '
        Me.mailfoundtb.Enabled = False
        Me.mailfoundtb.Location = New System.Drawing.Point(116, 41)
        Me.mailfoundtb.Name = "mailfoundtb"
        Me.mailfoundtb.Size = New System.Drawing.Size(100, 20)
        Me.mailfoundtb.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(295, 96)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(31, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "EDM"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(86, 122)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(24, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "PIA"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(288, 70)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(38, 13)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "Faxing"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(79, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(31, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "EDM"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(296, 44)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(26, 13)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Mail"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(72, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Faxing"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(80, 44)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(26, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Mail"
        '
        'upgradenextbutton
        '
        Me.upgradenextbutton.Enabled = False
        Me.upgradenextbutton.Location = New System.Drawing.Point(396, 628)
        Me.upgradenextbutton.Name = "upgradenextbutton"
        Me.upgradenextbutton.Size = New System.Drawing.Size(75, 23)
        Me.upgradenextbutton.TabIndex = 9
        Me.upgradenextbutton.Text = "Next >"
        Me.upgradenextbutton.UseVisualStyleBackColor = True
        '
        'closebutton
        '
        Me.closebutton.Location = New System.Drawing.Point(477, 628)
        Me.closebutton.Name = "closebutton"
        Me.closebutton.Size = New System.Drawing.Size(75, 23)
        Me.closebutton.TabIndex = 10
        Me.closebutton.Text = "Close"
        Me.closebutton.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripToolStripProgressBar1, Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 660)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 11, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(564, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 38
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripToolStripProgressBar1
        '
        Me.ToolStripToolStripProgressBar1.Name = "ToolStripToolStripProgressBar1"
        Me.ToolStripToolStripProgressBar1.Size = New System.Drawing.Size(160, 16)
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(122, 17)
        Me.ToolStripStatusLabel1.Text = "Awaiting user input ..."
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.newlicencebrowse)
        Me.GroupBox2.Controls.Add(Me.licencelocation)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 390)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(540, 63)
        Me.GroupBox2.TabIndex = 39
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Confirm New Licence Files Location"
        '
        'newlicencebrowse
        '
        Me.newlicencebrowse.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.newlicencebrowse.Location = New System.Drawing.Point(23, 23)
        Me.newlicencebrowse.Name = "newlicencebrowse"
        Me.newlicencebrowse.Size = New System.Drawing.Size(24, 23)
        Me.newlicencebrowse.TabIndex = 1
        Me.newlicencebrowse.Text = "..."
        Me.newlicencebrowse.UseVisualStyleBackColor = True
        '
        'licencelocation
        '
        Me.licencelocation.Location = New System.Drawing.Point(54, 25)
        Me.licencelocation.Name = "licencelocation"
        Me.licencelocation.Size = New System.Drawing.Size(466, 20)
        Me.licencelocation.TabIndex = 2
        '
        'backbutton
        '
        Me.backbutton.Location = New System.Drawing.Point(315, 628)
        Me.backbutton.Name = "backbutton"
        Me.backbutton.Size = New System.Drawing.Size(75, 23)
        Me.backbutton.TabIndex = 40
        Me.backbutton.Text = "< Back"
        Me.backbutton.UseVisualStyleBackColor = True
        '
        'PictureBox10
        '
        Me.PictureBox10.BackColor = System.Drawing.Color.White
        Me.PictureBox10.Image = CType(resources.GetObject("PictureBox10.Image"), System.Drawing.Image)
        Me.PictureBox10.Location = New System.Drawing.Point(35, 56)
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.Size = New System.Drawing.Size(37, 34)
        Me.PictureBox10.TabIndex = 41
        Me.PictureBox10.TabStop = False
        '
        'folderpcd
        '
        Me.folderpcd.Controls.Add(Me.folderpoolpwd)
        Me.folderpcd.Controls.Add(Me.folderpooluser)
        Me.folderpcd.Controls.Add(Me.folderlang)
        Me.folderpcd.Controls.Add(Me.folderfoldertb)
        Me.folderpcd.Controls.Add(Me.folderaliasname)
        Me.folderpcd.Controls.Add(Me.langcbbox)
        Me.folderpcd.Controls.Add(Me.poolaliaspass)
        Me.folderpcd.Controls.Add(Me.poolaliascb)
        Me.folderpcd.Controls.Add(Me.poolaliasuser)
        Me.folderpcd.Controls.Add(Me.poolaliasname)
        Me.folderpcd.Enabled = False
        Me.folderpcd.Location = New System.Drawing.Point(12, 221)
        Me.folderpcd.Name = "folderpcd"
        Me.folderpcd.Size = New System.Drawing.Size(540, 163)
        Me.folderpcd.TabIndex = 43
        Me.folderpcd.TabStop = False
        Me.folderpcd.Text = "Please Confirm Details"
        '
        'folderpoolpwd
        '
        Me.folderpoolpwd.BackColor = System.Drawing.Color.WhiteSmoke
        Me.folderpoolpwd.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.folderpoolpwd.Location = New System.Drawing.Point(23, 126)
        Me.folderpoolpwd.Name = "folderpoolpwd"
        Me.folderpoolpwd.Size = New System.Drawing.Size(180, 13)
        Me.folderpoolpwd.TabIndex = 33
        Me.folderpoolpwd.TabStop = False
        Me.folderpoolpwd.Text = "Pool Alias Password:"
        Me.folderpoolpwd.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'folderpooluser
        '
        Me.folderpooluser.BackColor = System.Drawing.Color.WhiteSmoke
        Me.folderpooluser.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.folderpooluser.Location = New System.Drawing.Point(23, 100)
        Me.folderpooluser.Name = "folderpooluser"
        Me.folderpooluser.Size = New System.Drawing.Size(180, 13)
        Me.folderpooluser.TabIndex = 32
        Me.folderpooluser.TabStop = False
        Me.folderpooluser.Text = "Pool Alias User:"
        Me.folderpooluser.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'folderlang
        '
        Me.folderlang.BackColor = System.Drawing.Color.WhiteSmoke
        Me.folderlang.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.folderlang.Location = New System.Drawing.Point(23, 74)
        Me.folderlang.Name = "folderlang"
        Me.folderlang.Size = New System.Drawing.Size(180, 13)
        Me.folderlang.TabIndex = 31
        Me.folderlang.TabStop = False
        Me.folderlang.Text = "Pool Alias Language:"
        Me.folderlang.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'folderfoldertb
        '
        Me.folderfoldertb.BackColor = System.Drawing.Color.WhiteSmoke
        Me.folderfoldertb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.folderfoldertb.Location = New System.Drawing.Point(23, 22)
        Me.folderfoldertb.Name = "folderfoldertb"
        Me.folderfoldertb.Size = New System.Drawing.Size(180, 13)
        Me.folderfoldertb.TabIndex = 29
        Me.folderfoldertb.TabStop = False
        Me.folderfoldertb.Text = "Folder:"
        Me.folderfoldertb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'folderaliasname
        '
        Me.folderaliasname.BackColor = System.Drawing.Color.WhiteSmoke
        Me.folderaliasname.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.folderaliasname.Location = New System.Drawing.Point(23, 47)
        Me.folderaliasname.Name = "folderaliasname"
        Me.folderaliasname.Size = New System.Drawing.Size(180, 13)
        Me.folderaliasname.TabIndex = 30
        Me.folderaliasname.TabStop = False
        Me.folderaliasname.Text = "Pool Alias Name:"
        Me.folderaliasname.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'langcbbox
        '
        Me.langcbbox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.langcbbox.FormattingEnabled = True
        Me.langcbbox.Items.AddRange(New Object() {"ENG", "BRI", "FRA", "SPA", "POR", "GER"})
        Me.langcbbox.Location = New System.Drawing.Point(209, 72)
        Me.langcbbox.Name = "langcbbox"
        Me.langcbbox.Size = New System.Drawing.Size(181, 21)
        Me.langcbbox.TabIndex = 10
        '
        'poolaliaspass
        '
        Me.poolaliaspass.Location = New System.Drawing.Point(209, 124)
        Me.poolaliaspass.Name = "poolaliaspass"
        Me.poolaliaspass.Size = New System.Drawing.Size(181, 20)
        Me.poolaliaspass.TabIndex = 12
        '
        'poolaliascb
        '
        Me.poolaliascb.FormattingEnabled = True
        Me.poolaliascb.Location = New System.Drawing.Point(209, 19)
        Me.poolaliascb.Name = "poolaliascb"
        Me.poolaliascb.Size = New System.Drawing.Size(181, 21)
        Me.poolaliascb.TabIndex = 8
        '
        'poolaliasuser
        '
        Me.poolaliasuser.Location = New System.Drawing.Point(209, 98)
        Me.poolaliasuser.Name = "poolaliasuser"
        Me.poolaliasuser.Size = New System.Drawing.Size(181, 20)
        Me.poolaliasuser.TabIndex = 11
        '
        'poolaliasname
        '
        Me.poolaliasname.Location = New System.Drawing.Point(209, 46)
        Me.poolaliasname.Name = "poolaliasname"
        Me.poolaliasname.Size = New System.Drawing.Size(181, 20)
        Me.poolaliasname.TabIndex = 9
        '
        'solugb
        '
        Me.solugb.Controls.Add(Me.browseforsollutionsxml)
        Me.solugb.Controls.Add(Me.solutionsxmltb)
        Me.solugb.Location = New System.Drawing.Point(12, 137)
        Me.solugb.Name = "solugb"
        Me.solugb.Size = New System.Drawing.Size(540, 78)
        Me.solugb.TabIndex = 42
        Me.solugb.TabStop = False
        Me.solugb.Text = "Sage ERP X3 solution.xml"
        '
        'browseforsollutionsxml
        '
        Me.browseforsollutionsxml.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.browseforsollutionsxml.Location = New System.Drawing.Point(23, 30)
        Me.browseforsollutionsxml.Name = "browseforsollutionsxml"
        Me.browseforsollutionsxml.Size = New System.Drawing.Size(24, 23)
        Me.browseforsollutionsxml.TabIndex = 1
        Me.browseforsollutionsxml.Text = "..."
        Me.browseforsollutionsxml.UseVisualStyleBackColor = True
        '
        'solutionsxmltb
        '
        Me.solutionsxmltb.Location = New System.Drawing.Point(53, 32)
        Me.solutionsxmltb.Name = "solutionsxmltb"
        Me.solutionsxmltb.Size = New System.Drawing.Size(457, 20)
        Me.solutionsxmltb.TabIndex = 1
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'foldersxmltb
        '
        Me.foldersxmltb.Location = New System.Drawing.Point(432, 48)
        Me.foldersxmltb.Name = "foldersxmltb"
        Me.foldersxmltb.Size = New System.Drawing.Size(100, 20)
        Me.foldersxmltb.TabIndex = 53
        Me.foldersxmltb.Visible = False
        '
        'x3webservername
        '
        Me.x3webservername.Location = New System.Drawing.Point(221, 100)
        Me.x3webservername.Name = "x3webservername"
        Me.x3webservername.Size = New System.Drawing.Size(136, 20)
        Me.x3webservername.TabIndex = 51
        Me.x3webservername.Visible = False
        '
        'x3webserverport
        '
        Me.x3webserverport.Location = New System.Drawing.Point(353, 74)
        Me.x3webserverport.MaxLength = 8
        Me.x3webserverport.Name = "x3webserverport"
        Me.x3webserverport.Size = New System.Drawing.Size(48, 20)
        Me.x3webserverport.TabIndex = 52
        Me.x3webserverport.Visible = False
        '
        'x3printservername
        '
        Me.x3printservername.Location = New System.Drawing.Point(188, 74)
        Me.x3printservername.Name = "x3printservername"
        Me.x3printservername.Size = New System.Drawing.Size(136, 20)
        Me.x3printservername.TabIndex = 49
        Me.x3printservername.Visible = False
        '
        'x3printserverport
        '
        Me.x3printserverport.Location = New System.Drawing.Point(353, 48)
        Me.x3printserverport.MaxLength = 8
        Me.x3printserverport.Name = "x3printserverport"
        Me.x3printserverport.Size = New System.Drawing.Size(48, 20)
        Me.x3printserverport.TabIndex = 50
        Me.x3printserverport.Visible = False
        '
        'actualinstalldir
        '
        Me.actualinstalldir.Location = New System.Drawing.Point(432, 74)
        Me.actualinstalldir.Name = "actualinstalldir"
        Me.actualinstalldir.Size = New System.Drawing.Size(100, 20)
        Me.actualinstalldir.TabIndex = 46
        Me.actualinstalldir.Visible = False
        '
        'updatedtb
        '
        Me.updatedtb.Location = New System.Drawing.Point(326, 22)
        Me.updatedtb.Name = "updatedtb"
        Me.updatedtb.Size = New System.Drawing.Size(100, 20)
        Me.updatedtb.TabIndex = 45
        Me.updatedtb.Visible = False
        '
        'dbwebqdotini
        '
        Me.dbwebqdotini.Location = New System.Drawing.Point(432, 22)
        Me.dbwebqdotini.Name = "dbwebqdotini"
        Me.dbwebqdotini.Size = New System.Drawing.Size(100, 20)
        Me.dbwebqdotini.TabIndex = 47
        Me.dbwebqdotini.Visible = False
        '
        'r10installedalready
        '
        Me.r10installedalready.Location = New System.Drawing.Point(247, 48)
        Me.r10installedalready.Name = "r10installedalready"
        Me.r10installedalready.Size = New System.Drawing.Size(100, 20)
        Me.r10installedalready.TabIndex = 48
        Me.r10installedalready.Visible = False
        '
        'upgrademode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(564, 682)
        Me.Controls.Add(Me.foldersxmltb)
        Me.Controls.Add(Me.folderpcd)
        Me.Controls.Add(Me.x3webservername)
        Me.Controls.Add(Me.solugb)
        Me.Controls.Add(Me.x3webserverport)
        Me.Controls.Add(Me.PictureBox10)
        Me.Controls.Add(Me.x3printservername)
        Me.Controls.Add(Me.backbutton)
        Me.Controls.Add(Me.x3printserverport)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.actualinstalldir)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.updatedtb)
        Me.Controls.Add(Me.closebutton)
        Me.Controls.Add(Me.dbwebqdotini)
        Me.Controls.Add(Me.r10installedalready)
        Me.Controls.Add(Me.upgradenextbutton)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "upgrademode"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        Me.folderpcd.ResumeLayout(False)
        Me.folderpcd.PerformLayout()
        Me.solugb.ResumeLayout(False)
        Me.solugb.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
