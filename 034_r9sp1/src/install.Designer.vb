Partial Class install
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(install))
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("DbLogin Admin Console")
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("BLOB Type Manager")
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("DbDeposit")
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("DbScanner")
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("DbArchive", New System.Windows.Forms.TreeNode() {TreeNode11, TreeNode12, TreeNode13})
        Dim TreeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("SolviFen")
        Dim TreeNode16 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("DbMail")
        Dim TreeNode17 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("DbCapture Interactive Client")
        Dim TreeNode18 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("DbCapture Admin Client")
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.browseforsollutionsxml = New System.Windows.Forms.Button
        Me.solutionsxmltb = New System.Windows.Forms.TextBox
        Me.x3serverssetupgb = New System.Windows.Forms.GroupBox
        Me.wserverpbox = New System.Windows.Forms.PictureBox
        Me.pserverpbox = New System.Windows.Forms.PictureBox
        Me.webservertb = New System.Windows.Forms.TextBox
        Me.x3webservername = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.x3webserverport = New System.Windows.Forms.TextBox
        Me.printservertb = New System.Windows.Forms.TextBox
        Me.x3printservername = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.x3printserverport = New System.Windows.Forms.TextBox
        Me.subtabcontrol = New System.Windows.Forms.TabControl
        Me.ServerSettings = New System.Windows.Forms.TabPage
        Me.setupinfogb = New System.Windows.Forms.GroupBox
        Me.setuppleasebrowse = New System.Windows.Forms.Label
        Me.serversettings_installbutton = New System.Windows.Forms.Button
        Me.serversettings_closebutton = New System.Windows.Forms.Button
        Me.serversettings_nextbutton = New System.Windows.Forms.Button
        Me.FolderSettings = New System.Windows.Forms.TabPage
        Me.folderinfogb = New System.Windows.Forms.GroupBox
        Me.folderinfo = New System.Windows.Forms.Label
        Me.poolinstallbutton = New System.Windows.Forms.Button
        Me.poolclosebutton = New System.Windows.Forms.Button
        Me.poolnextbutton = New System.Windows.Forms.Button
        Me.folderpcd = New System.Windows.Forms.GroupBox
        Me.folderpoolpwd = New System.Windows.Forms.TextBox
        Me.folderpooluser = New System.Windows.Forms.TextBox
        Me.folderlang = New System.Windows.Forms.TextBox
        Me.folderfoldertb = New System.Windows.Forms.TextBox
        Me.folderaliasname = New System.Windows.Forms.TextBox
        Me.langcbbox = New System.Windows.Forms.ComboBox
        Me.poolaliaspass = New System.Windows.Forms.TextBox
        Me.poolaliascb = New System.Windows.Forms.ComboBox
        Me.poolaliasuser = New System.Windows.Forms.TextBox
        Me.poolaliasname = New System.Windows.Forms.TextBox
        Me.Database = New System.Windows.Forms.TabPage
        Me.database_installbutton = New System.Windows.Forms.Button
        Me.database_closebutton = New System.Windows.Forms.Button
        Me.database_nextbutton = New System.Windows.Forms.Button
        Me.sqlgb = New System.Windows.Forms.GroupBox
        Me.database_testconnection = New System.Windows.Forms.Button
        Me.databasename = New System.Windows.Forms.TextBox
        Me.sql_auth_type = New System.Windows.Forms.ComboBox
        Me.sql_sql_user = New System.Windows.Forms.TextBox
        Me.sql_sql_pass = New System.Windows.Forms.TextBox
        Me.sqledmdbnametb = New System.Windows.Forms.TextBox
        Me.sql_instance_name = New System.Windows.Forms.ComboBox
        Me.sqlsqlpwdtb = New System.Windows.Forms.TextBox
        Me.dbcheckbutton = New System.Windows.Forms.Button
        Me.sqlsqluntb = New System.Windows.Forms.TextBox
        Me.sqlservernametb = New System.Windows.Forms.TextBox
        Me.authtypetb = New System.Windows.Forms.TextBox
        Me.dbinfogb = New System.Windows.Forms.GroupBox
        Me.dbtypebutton = New System.Windows.Forms.Button
        Me.dbtype = New System.Windows.Forms.ComboBox
        Me.dbdbtypetb = New System.Windows.Forms.TextBox
        Me.MailSettings = New System.Windows.Forms.TabPage
        Me.mailAdvanced = New System.Windows.Forms.Button
        Me.dbmailserverinstallbutton = New System.Windows.Forms.Button
        Me.mailclosebutton = New System.Windows.Forms.Button
        Me.mailnextbutton = New System.Windows.Forms.Button
        Me.email_infogb = New System.Windows.Forms.GroupBox
        Me.email_info_text = New System.Windows.Forms.Label
        Me.email_configgb = New System.Windows.Forms.GroupBox
        Me.mailserverreplyibutton = New System.Windows.Forms.PictureBox
        Me.mailserveributton = New System.Windows.Forms.PictureBox
        Me.mailserveradminibutton = New System.Windows.Forms.PictureBox
        Me.mailserverreplyemailtb = New System.Windows.Forms.TextBox
        Me.mailserverreplyaddress = New System.Windows.Forms.TextBox
        Me.mailserverdeliverymethodtb = New System.Windows.Forms.TextBox
        Me.mailserveradminemailtb = New System.Windows.Forms.TextBox
        Me.mailserverporttb = New System.Windows.Forms.TextBox
        Me.mailserveraddresstb = New System.Windows.Forms.TextBox
        Me.mapiname = New System.Windows.Forms.TextBox
        Me.deliverychoice = New System.Windows.Forms.ComboBox
        Me.mailserveradminaddress = New System.Windows.Forms.TextBox
        Me.mailserverport = New System.Windows.Forms.TextBox
        Me.mailserver = New System.Windows.Forms.TextBox
        Me.FaxSettings = New System.Windows.Forms.TabPage
        Me.dbfaxinstallbutton = New System.Windows.Forms.Button
        Me.dbfaxinstallclosebutton = New System.Windows.Forms.Button
        Me.dbfaxinstallnextbutton = New System.Windows.Forms.Button
        Me.fax_gb = New System.Windows.Forms.GroupBox
        Me.fax_info = New System.Windows.Forms.Label
        Me.fax_configgb = New System.Windows.Forms.GroupBox
        Me.faxprefix = New System.Windows.Forms.TextBox
        Me.faxprefixtb = New System.Windows.Forms.TextBox
        Me.faxprefixcb = New System.Windows.Forms.ComboBox
        Me.hostphonenumbertb = New System.Windows.Forms.TextBox
        Me.comport = New System.Windows.Forms.ComboBox
        Me.faxservercomporttb = New System.Windows.Forms.TextBox
        Me.hostphone = New System.Windows.Forms.TextBox
        Me.faxserveraddresstb = New System.Windows.Forms.TextBox
        Me.faxserver = New System.Windows.Forms.TextBox
        Me.PIASettings = New System.Windows.Forms.TabPage
        Me.procexp = New System.Windows.Forms.Button
        Me.ocrinstallbutton = New System.Windows.Forms.Button
        Me.ocrclosebutton = New System.Windows.Forms.Button
        Me.pia_configgb = New System.Windows.Forms.GroupBox
        Me.ocrappsservertb = New System.Windows.Forms.TextBox
        Me.x3appserverlabel = New System.Windows.Forms.Label
        Me.seconds = New System.Windows.Forms.TextBox
        Me.pdfpollingtb = New System.Windows.Forms.TextBox
        Me.TrackBar1 = New System.Windows.Forms.TrackBar
        Me.pfreqtb = New System.Windows.Forms.TextBox
        Me.pdfimporttb = New System.Windows.Forms.TextBox
        Me.browseforpdffileimportfolder = New System.Windows.Forms.Button
        Me.importfolder = New System.Windows.Forms.TextBox
        Me.pia_infogb = New System.Windows.Forms.GroupBox
        Me.pia_infotext = New System.Windows.Forms.Label
        Me.maintabcontrol = New System.Windows.Forms.TabControl
        Me.appsserversetup = New System.Windows.Forms.TabPage
        Me.clientsetup = New System.Windows.Forms.TabPage
        Me.procexpclients = New System.Windows.Forms.Button
        Me.clientcb = New System.Windows.Forms.CheckBox
        Me.clientconfigclosebutton = New System.Windows.Forms.Button
        Me.clientconfiginstallbutton = New System.Windows.Forms.Button
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.clientconfig_emailgb = New System.Windows.Forms.GroupBox
        Me.clientcheckbutton = New System.Windows.Forms.Button
        Me.appsserver = New System.Windows.Forms.TextBox
        Me.x3appsaddresstextbox = New System.Windows.Forms.TextBox
        Me.mailsystemtb = New System.Windows.Forms.TextBox
        Me.mailsystemcb = New System.Windows.Forms.ComboBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.installingmessage = New System.Windows.Forms.TextBox
        Me.ServiceController = New System.ServiceProcess.ServiceController
        Me.calsfound = New System.Windows.Forms.TextBox
        Me.docinstalled = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.sagex3apache = New System.Windows.Forms.TextBox
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DocumentationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.InstallationLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OSPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.foldersxmltb = New System.Windows.Forms.TextBox
        Me.OracleConnection_X3 = New System.Data.OracleClient.OracleConnection
        Me.architec = New System.Windows.Forms.TextBox
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.x3serverssetupgb.SuspendLayout()
        CType(Me.wserverpbox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pserverpbox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.subtabcontrol.SuspendLayout()
        Me.ServerSettings.SuspendLayout()
        Me.setupinfogb.SuspendLayout()
        Me.FolderSettings.SuspendLayout()
        Me.folderinfogb.SuspendLayout()
        Me.folderpcd.SuspendLayout()
        Me.Database.SuspendLayout()
        Me.sqlgb.SuspendLayout()
        Me.dbinfogb.SuspendLayout()
        Me.MailSettings.SuspendLayout()
        Me.email_infogb.SuspendLayout()
        Me.email_configgb.SuspendLayout()
        CType(Me.mailserverreplyibutton, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mailserveributton, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mailserveradminibutton, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FaxSettings.SuspendLayout()
        Me.fax_gb.SuspendLayout()
        Me.fax_configgb.SuspendLayout()
        Me.PIASettings.SuspendLayout()
        Me.pia_configgb.SuspendLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pia_infogb.SuspendLayout()
        Me.maintabcontrol.SuspendLayout()
        Me.appsserversetup.SuspendLayout()
        Me.clientsetup.SuspendLayout()
        Me.clientconfig_emailgb.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.PictureBox1.Location = New System.Drawing.Point(12, 27)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(540, 119)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 5
        Me.PictureBox1.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.browseforsollutionsxml)
        Me.GroupBox1.Controls.Add(Me.solutionsxmltb)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 81)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(486, 78)
        Me.GroupBox1.TabIndex = 32
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Sage ERP X3 solution.xml"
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
        Me.solutionsxmltb.Size = New System.Drawing.Size(406, 20)
        Me.solutionsxmltb.TabIndex = 1
        '
        'x3serverssetupgb
        '
        Me.x3serverssetupgb.Controls.Add(Me.wserverpbox)
        Me.x3serverssetupgb.Controls.Add(Me.pserverpbox)
        Me.x3serverssetupgb.Controls.Add(Me.webservertb)
        Me.x3serverssetupgb.Controls.Add(Me.x3webservername)
        Me.x3serverssetupgb.Controls.Add(Me.Label1)
        Me.x3serverssetupgb.Controls.Add(Me.x3webserverport)
        Me.x3serverssetupgb.Controls.Add(Me.printservertb)
        Me.x3serverssetupgb.Controls.Add(Me.x3printservername)
        Me.x3serverssetupgb.Controls.Add(Me.Label3)
        Me.x3serverssetupgb.Controls.Add(Me.x3printserverport)
        Me.x3serverssetupgb.Location = New System.Drawing.Point(13, 165)
        Me.x3serverssetupgb.Name = "x3serverssetupgb"
        Me.x3serverssetupgb.Size = New System.Drawing.Size(486, 95)
        Me.x3serverssetupgb.TabIndex = 34
        Me.x3serverssetupgb.TabStop = False
        Me.x3serverssetupgb.Text = "Configuration"
        '
        'wserverpbox
        '
        Me.wserverpbox.Image = CType(resources.GetObject("wserverpbox.Image"), System.Drawing.Image)
        Me.wserverpbox.Location = New System.Drawing.Point(330, 56)
        Me.wserverpbox.Name = "wserverpbox"
        Me.wserverpbox.Size = New System.Drawing.Size(16, 16)
        Me.wserverpbox.TabIndex = 62
        Me.wserverpbox.TabStop = False
        Me.ToolTip1.SetToolTip(Me.wserverpbox, "Ensure this is the DNS name of Sage ERP X3 Web Server")
        '
        'pserverpbox
        '
        Me.pserverpbox.Image = CType(resources.GetObject("pserverpbox.Image"), System.Drawing.Image)
        Me.pserverpbox.Location = New System.Drawing.Point(330, 30)
        Me.pserverpbox.Name = "pserverpbox"
        Me.pserverpbox.Size = New System.Drawing.Size(16, 16)
        Me.pserverpbox.TabIndex = 61
        Me.pserverpbox.TabStop = False
        Me.ToolTip1.SetToolTip(Me.pserverpbox, "Ensure this is the DNS name of Sage ERP X3 Print Server")
        '
        'webservertb
        '
        Me.webservertb.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.webservertb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.webservertb.Location = New System.Drawing.Point(6, 57)
        Me.webservertb.Name = "webservertb"
        Me.webservertb.Size = New System.Drawing.Size(176, 13)
        Me.webservertb.TabIndex = 27
        Me.webservertb.TabStop = False
        Me.webservertb.Text = "Sage ERP X3 Web Server:"
        Me.webservertb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'x3webservername
        '
        Me.x3webservername.Location = New System.Drawing.Point(188, 54)
        Me.x3webservername.Name = "x3webservername"
        Me.x3webservername.Size = New System.Drawing.Size(136, 20)
        Me.x3webservername.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(376, 57)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 13)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Port:"
        '
        'x3webserverport
        '
        Me.x3webserverport.Location = New System.Drawing.Point(411, 54)
        Me.x3webserverport.MaxLength = 8
        Me.x3webserverport.Name = "x3webserverport"
        Me.x3webserverport.Size = New System.Drawing.Size(48, 20)
        Me.x3webserverport.TabIndex = 5
        '
        'printservertb
        '
        Me.printservertb.BackColor = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.printservertb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.printservertb.Location = New System.Drawing.Point(6, 31)
        Me.printservertb.Name = "printservertb"
        Me.printservertb.Size = New System.Drawing.Size(176, 13)
        Me.printservertb.TabIndex = 23
        Me.printservertb.TabStop = False
        Me.printservertb.Text = "Sage ERP X3 Print Server:"
        Me.printservertb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'x3printservername
        '
        Me.x3printservername.Location = New System.Drawing.Point(188, 28)
        Me.x3printservername.Name = "x3printservername"
        Me.x3printservername.Size = New System.Drawing.Size(136, 20)
        Me.x3printservername.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(376, 31)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "Port:"
        '
        'x3printserverport
        '
        Me.x3printserverport.Location = New System.Drawing.Point(411, 28)
        Me.x3printserverport.MaxLength = 8
        Me.x3printserverport.Name = "x3printserverport"
        Me.x3printserverport.Size = New System.Drawing.Size(48, 20)
        Me.x3printserverport.TabIndex = 3
        '
        'subtabcontrol
        '
        Me.subtabcontrol.Controls.Add(Me.ServerSettings)
        Me.subtabcontrol.Controls.Add(Me.FolderSettings)
        Me.subtabcontrol.Controls.Add(Me.Database)
        Me.subtabcontrol.Controls.Add(Me.MailSettings)
        Me.subtabcontrol.Controls.Add(Me.FaxSettings)
        Me.subtabcontrol.Controls.Add(Me.PIASettings)
        Me.subtabcontrol.Location = New System.Drawing.Point(6, 6)
        Me.subtabcontrol.Name = "subtabcontrol"
        Me.subtabcontrol.SelectedIndex = 0
        Me.subtabcontrol.Size = New System.Drawing.Size(520, 330)
        Me.subtabcontrol.TabIndex = 35
        '
        'ServerSettings
        '
        Me.ServerSettings.Controls.Add(Me.setupinfogb)
        Me.ServerSettings.Controls.Add(Me.serversettings_installbutton)
        Me.ServerSettings.Controls.Add(Me.serversettings_closebutton)
        Me.ServerSettings.Controls.Add(Me.serversettings_nextbutton)
        Me.ServerSettings.Controls.Add(Me.GroupBox1)
        Me.ServerSettings.Controls.Add(Me.x3serverssetupgb)
        Me.ServerSettings.Location = New System.Drawing.Point(4, 22)
        Me.ServerSettings.Name = "ServerSettings"
        Me.ServerSettings.Padding = New System.Windows.Forms.Padding(3)
        Me.ServerSettings.Size = New System.Drawing.Size(512, 304)
        Me.ServerSettings.TabIndex = 0
        Me.ServerSettings.Text = "Setup"
        Me.ServerSettings.UseVisualStyleBackColor = True
        '
        'setupinfogb
        '
        Me.setupinfogb.Controls.Add(Me.setuppleasebrowse)
        Me.setupinfogb.Location = New System.Drawing.Point(13, 16)
        Me.setupinfogb.Name = "setupinfogb"
        Me.setupinfogb.Size = New System.Drawing.Size(486, 59)
        Me.setupinfogb.TabIndex = 39
        Me.setupinfogb.TabStop = False
        Me.setupinfogb.Text = "Information"
        '
        'setuppleasebrowse
        '
        Me.setuppleasebrowse.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.setuppleasebrowse.Location = New System.Drawing.Point(20, 14)
        Me.setuppleasebrowse.Name = "setuppleasebrowse"
        Me.setuppleasebrowse.Size = New System.Drawing.Size(439, 42)
        Me.setuppleasebrowse.TabIndex = 0
        Me.setuppleasebrowse.Text = "Please browse to the solution.xml in the Sage ERP X3 enviroment. Once confirmed, " & _
            "ensure the server details are correct. When satisfied, click Install to begin th" & _
            "e setup process."
        '
        'serversettings_installbutton
        '
        Me.serversettings_installbutton.Enabled = False
        Me.serversettings_installbutton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.serversettings_installbutton.Location = New System.Drawing.Point(262, 266)
        Me.serversettings_installbutton.Name = "serversettings_installbutton"
        Me.serversettings_installbutton.Size = New System.Drawing.Size(75, 23)
        Me.serversettings_installbutton.TabIndex = 6
        Me.serversettings_installbutton.Text = "Install"
        Me.serversettings_installbutton.UseVisualStyleBackColor = True
        '
        'serversettings_closebutton
        '
        Me.serversettings_closebutton.Location = New System.Drawing.Point(424, 266)
        Me.serversettings_closebutton.Name = "serversettings_closebutton"
        Me.serversettings_closebutton.Size = New System.Drawing.Size(75, 23)
        Me.serversettings_closebutton.TabIndex = 0
        Me.serversettings_closebutton.Text = "Close"
        Me.serversettings_closebutton.UseVisualStyleBackColor = True
        '
        'serversettings_nextbutton
        '
        Me.serversettings_nextbutton.Enabled = False
        Me.serversettings_nextbutton.Location = New System.Drawing.Point(343, 266)
        Me.serversettings_nextbutton.Name = "serversettings_nextbutton"
        Me.serversettings_nextbutton.Size = New System.Drawing.Size(75, 23)
        Me.serversettings_nextbutton.TabIndex = 7
        Me.serversettings_nextbutton.Text = "Next >"
        Me.serversettings_nextbutton.UseVisualStyleBackColor = True
        '
        'FolderSettings
        '
        Me.FolderSettings.Controls.Add(Me.folderinfogb)
        Me.FolderSettings.Controls.Add(Me.poolinstallbutton)
        Me.FolderSettings.Controls.Add(Me.poolclosebutton)
        Me.FolderSettings.Controls.Add(Me.poolnextbutton)
        Me.FolderSettings.Controls.Add(Me.folderpcd)
        Me.FolderSettings.Location = New System.Drawing.Point(4, 22)
        Me.FolderSettings.Name = "FolderSettings"
        Me.FolderSettings.Size = New System.Drawing.Size(512, 304)
        Me.FolderSettings.TabIndex = 5
        Me.FolderSettings.Text = "Folder"
        Me.FolderSettings.UseVisualStyleBackColor = True
        '
        'folderinfogb
        '
        Me.folderinfogb.Controls.Add(Me.folderinfo)
        Me.folderinfogb.Location = New System.Drawing.Point(13, 16)
        Me.folderinfogb.Name = "folderinfogb"
        Me.folderinfogb.Size = New System.Drawing.Size(486, 59)
        Me.folderinfogb.TabIndex = 42
        Me.folderinfogb.TabStop = False
        Me.folderinfogb.Text = "Information"
        '
        'folderinfo
        '
        Me.folderinfo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.folderinfo.Location = New System.Drawing.Point(20, 14)
        Me.folderinfo.Name = "folderinfo"
        Me.folderinfo.Size = New System.Drawing.Size(439, 42)
        Me.folderinfo.TabIndex = 0
        Me.folderinfo.Text = "Please populate the fields below with details matching the Sage ERP X3 Console pr" & _
            "e requisites. When satisfied, click Install to apply the configuration."
        '
        'poolinstallbutton
        '
        Me.poolinstallbutton.Enabled = False
        Me.poolinstallbutton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.poolinstallbutton.Location = New System.Drawing.Point(262, 266)
        Me.poolinstallbutton.Name = "poolinstallbutton"
        Me.poolinstallbutton.Size = New System.Drawing.Size(75, 23)
        Me.poolinstallbutton.TabIndex = 13
        Me.poolinstallbutton.Text = "Install"
        Me.poolinstallbutton.UseVisualStyleBackColor = True
        '
        'poolclosebutton
        '
        Me.poolclosebutton.Location = New System.Drawing.Point(424, 266)
        Me.poolclosebutton.Name = "poolclosebutton"
        Me.poolclosebutton.Size = New System.Drawing.Size(75, 23)
        Me.poolclosebutton.TabIndex = 0
        Me.poolclosebutton.Text = "Close"
        Me.poolclosebutton.UseVisualStyleBackColor = True
        '
        'poolnextbutton
        '
        Me.poolnextbutton.Enabled = False
        Me.poolnextbutton.Location = New System.Drawing.Point(343, 266)
        Me.poolnextbutton.Name = "poolnextbutton"
        Me.poolnextbutton.Size = New System.Drawing.Size(75, 23)
        Me.poolnextbutton.TabIndex = 14
        Me.poolnextbutton.Text = "Next >"
        Me.poolnextbutton.UseVisualStyleBackColor = True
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
        Me.folderpcd.Location = New System.Drawing.Point(13, 81)
        Me.folderpcd.Name = "folderpcd"
        Me.folderpcd.Size = New System.Drawing.Size(478, 163)
        Me.folderpcd.TabIndex = 10
        Me.folderpcd.TabStop = False
        Me.folderpcd.Text = "Please Confirm Details"
        '
        'folderpoolpwd
        '
        Me.folderpoolpwd.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.folderpoolpwd.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.folderpoolpwd.Location = New System.Drawing.Point(17, 126)
        Me.folderpoolpwd.Name = "folderpoolpwd"
        Me.folderpoolpwd.Size = New System.Drawing.Size(157, 13)
        Me.folderpoolpwd.TabIndex = 33
        Me.folderpoolpwd.TabStop = False
        Me.folderpoolpwd.Text = "Pool Alias Password:"
        Me.folderpoolpwd.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'folderpooluser
        '
        Me.folderpooluser.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.folderpooluser.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.folderpooluser.Location = New System.Drawing.Point(17, 100)
        Me.folderpooluser.Name = "folderpooluser"
        Me.folderpooluser.Size = New System.Drawing.Size(157, 13)
        Me.folderpooluser.TabIndex = 32
        Me.folderpooluser.TabStop = False
        Me.folderpooluser.Text = "Pool Alias User:"
        Me.folderpooluser.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'folderlang
        '
        Me.folderlang.BackColor = System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.folderlang.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.folderlang.Location = New System.Drawing.Point(17, 74)
        Me.folderlang.Name = "folderlang"
        Me.folderlang.Size = New System.Drawing.Size(157, 13)
        Me.folderlang.TabIndex = 31
        Me.folderlang.TabStop = False
        Me.folderlang.Text = "Pool Alias Language:"
        Me.folderlang.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'folderfoldertb
        '
        Me.folderfoldertb.BackColor = System.Drawing.Color.FromArgb(CType(CType(205, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.folderfoldertb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.folderfoldertb.Location = New System.Drawing.Point(17, 22)
        Me.folderfoldertb.Name = "folderfoldertb"
        Me.folderfoldertb.Size = New System.Drawing.Size(157, 13)
        Me.folderfoldertb.TabIndex = 29
        Me.folderfoldertb.TabStop = False
        Me.folderfoldertb.Text = "Folder:"
        Me.folderfoldertb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'folderaliasname
        '
        Me.folderaliasname.BackColor = System.Drawing.Color.FromArgb(CType(CType(202, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.folderaliasname.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.folderaliasname.Location = New System.Drawing.Point(17, 47)
        Me.folderaliasname.Name = "folderaliasname"
        Me.folderaliasname.Size = New System.Drawing.Size(157, 13)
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
        Me.langcbbox.Location = New System.Drawing.Point(180, 72)
        Me.langcbbox.Name = "langcbbox"
        Me.langcbbox.Size = New System.Drawing.Size(181, 21)
        Me.langcbbox.TabIndex = 10
        '
        'poolaliaspass
        '
        Me.poolaliaspass.Location = New System.Drawing.Point(180, 124)
        Me.poolaliaspass.Name = "poolaliaspass"
        Me.poolaliaspass.Size = New System.Drawing.Size(181, 20)
        Me.poolaliaspass.TabIndex = 12
        '
        'poolaliascb
        '
        Me.poolaliascb.FormattingEnabled = True
        Me.poolaliascb.Location = New System.Drawing.Point(180, 19)
        Me.poolaliascb.Name = "poolaliascb"
        Me.poolaliascb.Size = New System.Drawing.Size(181, 21)
        Me.poolaliascb.TabIndex = 8
        '
        'poolaliasuser
        '
        Me.poolaliasuser.Location = New System.Drawing.Point(180, 98)
        Me.poolaliasuser.Name = "poolaliasuser"
        Me.poolaliasuser.Size = New System.Drawing.Size(181, 20)
        Me.poolaliasuser.TabIndex = 11
        '
        'poolaliasname
        '
        Me.poolaliasname.Location = New System.Drawing.Point(180, 46)
        Me.poolaliasname.Name = "poolaliasname"
        Me.poolaliasname.Size = New System.Drawing.Size(181, 20)
        Me.poolaliasname.TabIndex = 9
        '
        'Database
        '
        Me.Database.Controls.Add(Me.database_installbutton)
        Me.Database.Controls.Add(Me.database_closebutton)
        Me.Database.Controls.Add(Me.database_nextbutton)
        Me.Database.Controls.Add(Me.sqlgb)
        Me.Database.Controls.Add(Me.dbinfogb)
        Me.Database.Location = New System.Drawing.Point(4, 22)
        Me.Database.Name = "Database"
        Me.Database.Padding = New System.Windows.Forms.Padding(3)
        Me.Database.Size = New System.Drawing.Size(512, 304)
        Me.Database.TabIndex = 1
        Me.Database.Text = "Database"
        Me.Database.UseVisualStyleBackColor = True
        '
        'database_installbutton
        '
        Me.database_installbutton.Enabled = False
        Me.database_installbutton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.database_installbutton.Location = New System.Drawing.Point(262, 266)
        Me.database_installbutton.Name = "database_installbutton"
        Me.database_installbutton.Size = New System.Drawing.Size(75, 23)
        Me.database_installbutton.TabIndex = 21
        Me.database_installbutton.Text = "Install"
        Me.database_installbutton.UseVisualStyleBackColor = True
        '
        'database_closebutton
        '
        Me.database_closebutton.Location = New System.Drawing.Point(424, 266)
        Me.database_closebutton.Name = "database_closebutton"
        Me.database_closebutton.Size = New System.Drawing.Size(75, 23)
        Me.database_closebutton.TabIndex = 0
        Me.database_closebutton.Text = "Close"
        Me.database_closebutton.UseVisualStyleBackColor = True
        '
        'database_nextbutton
        '
        Me.database_nextbutton.Enabled = False
        Me.database_nextbutton.Location = New System.Drawing.Point(343, 266)
        Me.database_nextbutton.Name = "database_nextbutton"
        Me.database_nextbutton.Size = New System.Drawing.Size(75, 23)
        Me.database_nextbutton.TabIndex = 22
        Me.database_nextbutton.Text = "Next >"
        Me.database_nextbutton.UseVisualStyleBackColor = True
        '
        'sqlgb
        '
        Me.sqlgb.Controls.Add(Me.database_testconnection)
        Me.sqlgb.Controls.Add(Me.databasename)
        Me.sqlgb.Controls.Add(Me.sql_auth_type)
        Me.sqlgb.Controls.Add(Me.sql_sql_user)
        Me.sqlgb.Controls.Add(Me.sql_sql_pass)
        Me.sqlgb.Controls.Add(Me.sqledmdbnametb)
        Me.sqlgb.Controls.Add(Me.sql_instance_name)
        Me.sqlgb.Controls.Add(Me.sqlsqlpwdtb)
        Me.sqlgb.Controls.Add(Me.dbcheckbutton)
        Me.sqlgb.Controls.Add(Me.sqlsqluntb)
        Me.sqlgb.Controls.Add(Me.sqlservernametb)
        Me.sqlgb.Controls.Add(Me.authtypetb)
        Me.sqlgb.Location = New System.Drawing.Point(13, 81)
        Me.sqlgb.Name = "sqlgb"
        Me.sqlgb.Size = New System.Drawing.Size(486, 161)
        Me.sqlgb.TabIndex = 35
        Me.sqlgb.TabStop = False
        Me.sqlgb.Text = "Database Setup"
        '
        'database_testconnection
        '
        Me.database_testconnection.Enabled = False
        Me.database_testconnection.Location = New System.Drawing.Point(366, 123)
        Me.database_testconnection.Name = "database_testconnection"
        Me.database_testconnection.Size = New System.Drawing.Size(75, 23)
        Me.database_testconnection.TabIndex = 70
        Me.database_testconnection.Text = "Test"
        Me.ToolTip1.SetToolTip(Me.database_testconnection, "Click here to test the connection details entered")
        Me.database_testconnection.UseVisualStyleBackColor = True
        Me.database_testconnection.Visible = False
        '
        'databasename
        '
        Me.databasename.Location = New System.Drawing.Point(180, 125)
        Me.databasename.Name = "databasename"
        Me.databasename.Size = New System.Drawing.Size(180, 20)
        Me.databasename.TabIndex = 20
        '
        'sql_auth_type
        '
        Me.sql_auth_type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.sql_auth_type.FormattingEnabled = True
        Me.sql_auth_type.Location = New System.Drawing.Point(180, 46)
        Me.sql_auth_type.Name = "sql_auth_type"
        Me.sql_auth_type.Size = New System.Drawing.Size(180, 21)
        Me.sql_auth_type.TabIndex = 17
        '
        'sql_sql_user
        '
        Me.sql_sql_user.Location = New System.Drawing.Point(180, 73)
        Me.sql_sql_user.Name = "sql_sql_user"
        Me.sql_sql_user.Size = New System.Drawing.Size(180, 20)
        Me.sql_sql_user.TabIndex = 18
        '
        'sql_sql_pass
        '
        Me.sql_sql_pass.Location = New System.Drawing.Point(180, 99)
        Me.sql_sql_pass.Name = "sql_sql_pass"
        Me.sql_sql_pass.Size = New System.Drawing.Size(180, 20)
        Me.sql_sql_pass.TabIndex = 19
        '
        'sqledmdbnametb
        '
        Me.sqledmdbnametb.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.sqledmdbnametb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sqledmdbnametb.Location = New System.Drawing.Point(17, 128)
        Me.sqledmdbnametb.Name = "sqledmdbnametb"
        Me.sqledmdbnametb.Size = New System.Drawing.Size(157, 13)
        Me.sqledmdbnametb.TabIndex = 28
        Me.sqledmdbnametb.TabStop = False
        Me.sqledmdbnametb.Text = "EDM Database Name:"
        Me.sqledmdbnametb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'sql_instance_name
        '
        Me.sql_instance_name.FormattingEnabled = True
        Me.sql_instance_name.Location = New System.Drawing.Point(180, 19)
        Me.sql_instance_name.Name = "sql_instance_name"
        Me.sql_instance_name.Size = New System.Drawing.Size(180, 21)
        Me.sql_instance_name.TabIndex = 16
        '
        'sqlsqlpwdtb
        '
        Me.sqlsqlpwdtb.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.sqlsqlpwdtb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sqlsqlpwdtb.Location = New System.Drawing.Point(17, 102)
        Me.sqlsqlpwdtb.Name = "sqlsqlpwdtb"
        Me.sqlsqlpwdtb.Size = New System.Drawing.Size(157, 13)
        Me.sqlsqlpwdtb.TabIndex = 27
        Me.sqlsqlpwdtb.TabStop = False
        Me.sqlsqlpwdtb.Text = "Database Password:"
        Me.sqlsqlpwdtb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'dbcheckbutton
        '
        Me.dbcheckbutton.Location = New System.Drawing.Point(366, 19)
        Me.dbcheckbutton.Name = "dbcheckbutton"
        Me.dbcheckbutton.Size = New System.Drawing.Size(75, 21)
        Me.dbcheckbutton.TabIndex = 69
        Me.dbcheckbutton.Text = "List"
        Me.ToolTip1.SetToolTip(Me.dbcheckbutton, "Click here to find available SQL Instances to create the EDM database")
        Me.dbcheckbutton.UseVisualStyleBackColor = True
        Me.dbcheckbutton.Visible = False
        '
        'sqlsqluntb
        '
        Me.sqlsqluntb.BackColor = System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.sqlsqluntb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sqlsqluntb.Location = New System.Drawing.Point(17, 76)
        Me.sqlsqluntb.Name = "sqlsqluntb"
        Me.sqlsqluntb.Size = New System.Drawing.Size(157, 13)
        Me.sqlsqluntb.TabIndex = 26
        Me.sqlsqluntb.TabStop = False
        Me.sqlsqluntb.Text = "Database Username:"
        Me.sqlsqluntb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'sqlservernametb
        '
        Me.sqlservernametb.BackColor = System.Drawing.Color.FromArgb(CType(CType(205, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.sqlservernametb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sqlservernametb.Location = New System.Drawing.Point(17, 24)
        Me.sqlservernametb.Name = "sqlservernametb"
        Me.sqlservernametb.Size = New System.Drawing.Size(157, 13)
        Me.sqlservernametb.TabIndex = 0
        Me.sqlservernametb.TabStop = False
        Me.sqlservernametb.Text = "Database Instance Name:"
        Me.sqlservernametb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'authtypetb
        '
        Me.authtypetb.BackColor = System.Drawing.Color.FromArgb(CType(CType(202, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.authtypetb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.authtypetb.Location = New System.Drawing.Point(17, 49)
        Me.authtypetb.Name = "authtypetb"
        Me.authtypetb.Size = New System.Drawing.Size(157, 13)
        Me.authtypetb.TabIndex = 25
        Me.authtypetb.TabStop = False
        Me.authtypetb.Text = "Authentication Type:"
        Me.authtypetb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'dbinfogb
        '
        Me.dbinfogb.Controls.Add(Me.dbtypebutton)
        Me.dbinfogb.Controls.Add(Me.dbtype)
        Me.dbinfogb.Controls.Add(Me.dbdbtypetb)
        Me.dbinfogb.Location = New System.Drawing.Point(13, 16)
        Me.dbinfogb.Name = "dbinfogb"
        Me.dbinfogb.Size = New System.Drawing.Size(486, 59)
        Me.dbinfogb.TabIndex = 34
        Me.dbinfogb.TabStop = False
        Me.dbinfogb.Text = "Please Select"
        '
        'dbtypebutton
        '
        Me.dbtypebutton.Location = New System.Drawing.Point(366, 19)
        Me.dbtypebutton.Name = "dbtypebutton"
        Me.dbtypebutton.Size = New System.Drawing.Size(75, 21)
        Me.dbtypebutton.TabIndex = 30
        Me.dbtypebutton.Text = "Select"
        Me.dbtypebutton.UseVisualStyleBackColor = True
        '
        'dbtype
        '
        Me.dbtype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.dbtype.FormattingEnabled = True
        Me.dbtype.Items.AddRange(New Object() {"SQL ", "Oracle"})
        Me.dbtype.Location = New System.Drawing.Point(180, 19)
        Me.dbtype.Name = "dbtype"
        Me.dbtype.Size = New System.Drawing.Size(180, 21)
        Me.dbtype.TabIndex = 15
        '
        'dbdbtypetb
        '
        Me.dbdbtypetb.BackColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.dbdbtypetb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dbdbtypetb.Location = New System.Drawing.Point(17, 22)
        Me.dbdbtypetb.Name = "dbdbtypetb"
        Me.dbdbtypetb.Size = New System.Drawing.Size(157, 13)
        Me.dbdbtypetb.TabIndex = 28
        Me.dbdbtypetb.TabStop = False
        Me.dbdbtypetb.Text = "Database Type:"
        Me.dbdbtypetb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MailSettings
        '
        Me.MailSettings.Controls.Add(Me.mailAdvanced)
        Me.MailSettings.Controls.Add(Me.dbmailserverinstallbutton)
        Me.MailSettings.Controls.Add(Me.mailclosebutton)
        Me.MailSettings.Controls.Add(Me.mailnextbutton)
        Me.MailSettings.Controls.Add(Me.email_infogb)
        Me.MailSettings.Controls.Add(Me.email_configgb)
        Me.MailSettings.Location = New System.Drawing.Point(4, 22)
        Me.MailSettings.Name = "MailSettings"
        Me.MailSettings.Size = New System.Drawing.Size(512, 304)
        Me.MailSettings.TabIndex = 2
        Me.MailSettings.Text = "Email"
        Me.MailSettings.UseVisualStyleBackColor = True
        '
        'mailAdvanced
        '
        Me.mailAdvanced.Enabled = False
        Me.mailAdvanced.Location = New System.Drawing.Point(13, 266)
        Me.mailAdvanced.Name = "mailAdvanced"
        Me.mailAdvanced.Size = New System.Drawing.Size(75, 23)
        Me.mailAdvanced.TabIndex = 31
        Me.mailAdvanced.Text = "Advanced"
        Me.mailAdvanced.UseVisualStyleBackColor = True
        '
        'dbmailserverinstallbutton
        '
        Me.dbmailserverinstallbutton.Enabled = False
        Me.dbmailserverinstallbutton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dbmailserverinstallbutton.Location = New System.Drawing.Point(262, 266)
        Me.dbmailserverinstallbutton.Name = "dbmailserverinstallbutton"
        Me.dbmailserverinstallbutton.Size = New System.Drawing.Size(75, 23)
        Me.dbmailserverinstallbutton.TabIndex = 29
        Me.dbmailserverinstallbutton.Text = "Install"
        Me.dbmailserverinstallbutton.UseVisualStyleBackColor = True
        '
        'mailclosebutton
        '
        Me.mailclosebutton.Location = New System.Drawing.Point(424, 266)
        Me.mailclosebutton.Name = "mailclosebutton"
        Me.mailclosebutton.Size = New System.Drawing.Size(75, 23)
        Me.mailclosebutton.TabIndex = 0
        Me.mailclosebutton.Text = "Close"
        Me.mailclosebutton.UseVisualStyleBackColor = True
        '
        'mailnextbutton
        '
        Me.mailnextbutton.Enabled = False
        Me.mailnextbutton.Location = New System.Drawing.Point(343, 266)
        Me.mailnextbutton.Name = "mailnextbutton"
        Me.mailnextbutton.Size = New System.Drawing.Size(75, 23)
        Me.mailnextbutton.TabIndex = 30
        Me.mailnextbutton.Text = "Next >"
        Me.mailnextbutton.UseVisualStyleBackColor = True
        '
        'email_infogb
        '
        Me.email_infogb.Controls.Add(Me.email_info_text)
        Me.email_infogb.Location = New System.Drawing.Point(13, 16)
        Me.email_infogb.Name = "email_infogb"
        Me.email_infogb.Size = New System.Drawing.Size(486, 59)
        Me.email_infogb.TabIndex = 14
        Me.email_infogb.TabStop = False
        Me.email_infogb.Text = "Information"
        '
        'email_info_text
        '
        Me.email_info_text.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.email_info_text.Location = New System.Drawing.Point(20, 14)
        Me.email_info_text.Name = "email_info_text"
        Me.email_info_text.Size = New System.Drawing.Size(442, 40)
        Me.email_info_text.TabIndex = 0
        Me.email_info_text.Text = "Please populate the fields below with the relevant details, then click Install to " & _
            "add email functionality to the EDM system."
        '
        'email_configgb
        '
        Me.email_configgb.Controls.Add(Me.mailserverreplyibutton)
        Me.email_configgb.Controls.Add(Me.mailserveributton)
        Me.email_configgb.Controls.Add(Me.mailserveradminibutton)
        Me.email_configgb.Controls.Add(Me.mailserverreplyemailtb)
        Me.email_configgb.Controls.Add(Me.mailserverreplyaddress)
        Me.email_configgb.Controls.Add(Me.mailserverdeliverymethodtb)
        Me.email_configgb.Controls.Add(Me.mailserveradminemailtb)
        Me.email_configgb.Controls.Add(Me.mailserverporttb)
        Me.email_configgb.Controls.Add(Me.mailserveraddresstb)
        Me.email_configgb.Controls.Add(Me.mapiname)
        Me.email_configgb.Controls.Add(Me.deliverychoice)
        Me.email_configgb.Controls.Add(Me.mailserveradminaddress)
        Me.email_configgb.Controls.Add(Me.mailserverport)
        Me.email_configgb.Controls.Add(Me.mailserver)
        Me.email_configgb.Location = New System.Drawing.Point(13, 81)
        Me.email_configgb.Name = "email_configgb"
        Me.email_configgb.Size = New System.Drawing.Size(486, 160)
        Me.email_configgb.TabIndex = 13
        Me.email_configgb.TabStop = False
        Me.email_configgb.Text = "Configuration"
        '
        'mailserverreplyibutton
        '
        Me.mailserverreplyibutton.Image = CType(resources.GetObject("mailserverreplyibutton.Image"), System.Drawing.Image)
        Me.mailserverreplyibutton.Location = New System.Drawing.Point(380, 100)
        Me.mailserverreplyibutton.Name = "mailserverreplyibutton"
        Me.mailserverreplyibutton.Size = New System.Drawing.Size(16, 16)
        Me.mailserverreplyibutton.TabIndex = 64
        Me.mailserverreplyibutton.TabStop = False
        Me.ToolTip1.SetToolTip(Me.mailserverreplyibutton, "The default reply address if none are supplied. This will also set the default fr" & _
                "om address")
        '
        'mailserveributton
        '
        Me.mailserveributton.Image = CType(resources.GetObject("mailserveributton.Image"), System.Drawing.Image)
        Me.mailserveributton.Location = New System.Drawing.Point(380, 21)
        Me.mailserveributton.Name = "mailserveributton"
        Me.mailserveributton.Size = New System.Drawing.Size(16, 16)
        Me.mailserveributton.TabIndex = 63
        Me.mailserveributton.TabStop = False
        Me.ToolTip1.SetToolTip(Me.mailserveributton, "Ensure relaying is enabled on this server before using the system")
        '
        'mailserveradminibutton
        '
        Me.mailserveradminibutton.Image = CType(resources.GetObject("mailserveradminibutton.Image"), System.Drawing.Image)
        Me.mailserveradminibutton.Location = New System.Drawing.Point(380, 74)
        Me.mailserveradminibutton.Name = "mailserveradminibutton"
        Me.mailserveradminibutton.Size = New System.Drawing.Size(16, 16)
        Me.mailserveradminibutton.TabIndex = 62
        Me.mailserveradminibutton.TabStop = False
        Me.ToolTip1.SetToolTip(Me.mailserveradminibutton, "The IT administrator who will receive emails regarding issues / errors in the sys" & _
                "tem")
        '
        'mailserverreplyemailtb
        '
        Me.mailserverreplyemailtb.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.mailserverreplyemailtb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mailserverreplyemailtb.Location = New System.Drawing.Point(6, 100)
        Me.mailserverreplyemailtb.Name = "mailserverreplyemailtb"
        Me.mailserverreplyemailtb.Size = New System.Drawing.Size(168, 13)
        Me.mailserverreplyemailtb.TabIndex = 18
        Me.mailserverreplyemailtb.TabStop = False
        Me.mailserverreplyemailtb.Text = "Default Reply Email:"
        Me.mailserverreplyemailtb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'mailserverreplyaddress
        '
        Me.mailserverreplyaddress.Location = New System.Drawing.Point(180, 97)
        Me.mailserverreplyaddress.Name = "mailserverreplyaddress"
        Me.mailserverreplyaddress.Size = New System.Drawing.Size(194, 20)
        Me.mailserverreplyaddress.TabIndex = 26
        '
        'mailserverdeliverymethodtb
        '
        Me.mailserverdeliverymethodtb.BackColor = System.Drawing.Color.FromArgb(CType(CType(219, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.mailserverdeliverymethodtb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mailserverdeliverymethodtb.Location = New System.Drawing.Point(6, 126)
        Me.mailserverdeliverymethodtb.Name = "mailserverdeliverymethodtb"
        Me.mailserverdeliverymethodtb.Size = New System.Drawing.Size(168, 13)
        Me.mailserverdeliverymethodtb.TabIndex = 16
        Me.mailserverdeliverymethodtb.TabStop = False
        Me.mailserverdeliverymethodtb.Text = "Delivery Method:"
        Me.mailserverdeliverymethodtb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'mailserveradminemailtb
        '
        Me.mailserveradminemailtb.BackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.mailserveradminemailtb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mailserveradminemailtb.Location = New System.Drawing.Point(6, 74)
        Me.mailserveradminemailtb.Name = "mailserveradminemailtb"
        Me.mailserveradminemailtb.Size = New System.Drawing.Size(168, 13)
        Me.mailserveradminemailtb.TabIndex = 15
        Me.mailserveradminemailtb.TabStop = False
        Me.mailserveradminemailtb.Text = "Administrator Email:"
        Me.mailserveradminemailtb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'mailserverporttb
        '
        Me.mailserverporttb.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.mailserverporttb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mailserverporttb.Location = New System.Drawing.Point(6, 48)
        Me.mailserverporttb.Name = "mailserverporttb"
        Me.mailserverporttb.Size = New System.Drawing.Size(168, 13)
        Me.mailserverporttb.TabIndex = 14
        Me.mailserverporttb.TabStop = False
        Me.mailserverporttb.Text = "Mail Server Port:"
        Me.mailserverporttb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'mailserveraddresstb
        '
        Me.mailserveraddresstb.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.mailserveraddresstb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mailserveraddresstb.Location = New System.Drawing.Point(6, 22)
        Me.mailserveraddresstb.Name = "mailserveraddresstb"
        Me.mailserveraddresstb.Size = New System.Drawing.Size(168, 13)
        Me.mailserveraddresstb.TabIndex = 13
        Me.mailserveraddresstb.TabStop = False
        Me.mailserveraddresstb.Text = "Mail Server Address:"
        Me.mailserveraddresstb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'mapiname
        '
        Me.mapiname.Location = New System.Drawing.Point(261, 123)
        Me.mapiname.Name = "mapiname"
        Me.mapiname.Size = New System.Drawing.Size(113, 20)
        Me.mapiname.TabIndex = 28
        Me.mapiname.Text = "MAPINAME"
        Me.mapiname.Visible = False
        '
        'deliverychoice
        '
        Me.deliverychoice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.deliverychoice.FormattingEnabled = True
        Me.deliverychoice.Items.AddRange(New Object() {"SMTP", "MAPI"})
        Me.deliverychoice.Location = New System.Drawing.Point(180, 123)
        Me.deliverychoice.Name = "deliverychoice"
        Me.deliverychoice.Size = New System.Drawing.Size(75, 21)
        Me.deliverychoice.TabIndex = 27
        '
        'mailserveradminaddress
        '
        Me.mailserveradminaddress.Location = New System.Drawing.Point(180, 71)
        Me.mailserveradminaddress.Name = "mailserveradminaddress"
        Me.mailserveradminaddress.Size = New System.Drawing.Size(194, 20)
        Me.mailserveradminaddress.TabIndex = 25
        '
        'mailserverport
        '
        Me.mailserverport.Location = New System.Drawing.Point(180, 45)
        Me.mailserverport.Name = "mailserverport"
        Me.mailserverport.Size = New System.Drawing.Size(75, 20)
        Me.mailserverport.TabIndex = 24
        '
        'mailserver
        '
        Me.mailserver.Location = New System.Drawing.Point(180, 19)
        Me.mailserver.Name = "mailserver"
        Me.mailserver.Size = New System.Drawing.Size(194, 20)
        Me.mailserver.TabIndex = 23
        '
        'FaxSettings
        '
        Me.FaxSettings.Controls.Add(Me.dbfaxinstallbutton)
        Me.FaxSettings.Controls.Add(Me.dbfaxinstallclosebutton)
        Me.FaxSettings.Controls.Add(Me.dbfaxinstallnextbutton)
        Me.FaxSettings.Controls.Add(Me.fax_gb)
        Me.FaxSettings.Controls.Add(Me.fax_configgb)
        Me.FaxSettings.Location = New System.Drawing.Point(4, 22)
        Me.FaxSettings.Name = "FaxSettings"
        Me.FaxSettings.Size = New System.Drawing.Size(512, 304)
        Me.FaxSettings.TabIndex = 3
        Me.FaxSettings.Text = "Fax"
        Me.FaxSettings.UseVisualStyleBackColor = True
        '
        'dbfaxinstallbutton
        '
        Me.dbfaxinstallbutton.Enabled = False
        Me.dbfaxinstallbutton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dbfaxinstallbutton.Location = New System.Drawing.Point(262, 266)
        Me.dbfaxinstallbutton.Name = "dbfaxinstallbutton"
        Me.dbfaxinstallbutton.Size = New System.Drawing.Size(75, 23)
        Me.dbfaxinstallbutton.TabIndex = 35
        Me.dbfaxinstallbutton.Text = "Install"
        Me.dbfaxinstallbutton.UseVisualStyleBackColor = True
        '
        'dbfaxinstallclosebutton
        '
        Me.dbfaxinstallclosebutton.Location = New System.Drawing.Point(424, 266)
        Me.dbfaxinstallclosebutton.Name = "dbfaxinstallclosebutton"
        Me.dbfaxinstallclosebutton.Size = New System.Drawing.Size(75, 23)
        Me.dbfaxinstallclosebutton.TabIndex = 0
        Me.dbfaxinstallclosebutton.Text = "Close"
        Me.dbfaxinstallclosebutton.UseVisualStyleBackColor = True
        '
        'dbfaxinstallnextbutton
        '
        Me.dbfaxinstallnextbutton.Enabled = False
        Me.dbfaxinstallnextbutton.Location = New System.Drawing.Point(343, 266)
        Me.dbfaxinstallnextbutton.Name = "dbfaxinstallnextbutton"
        Me.dbfaxinstallnextbutton.Size = New System.Drawing.Size(75, 23)
        Me.dbfaxinstallnextbutton.TabIndex = 36
        Me.dbfaxinstallnextbutton.Text = "Next >"
        Me.dbfaxinstallnextbutton.UseVisualStyleBackColor = True
        '
        'fax_gb
        '
        Me.fax_gb.Controls.Add(Me.fax_info)
        Me.fax_gb.Location = New System.Drawing.Point(13, 16)
        Me.fax_gb.Name = "fax_gb"
        Me.fax_gb.Size = New System.Drawing.Size(486, 59)
        Me.fax_gb.TabIndex = 15
        Me.fax_gb.TabStop = False
        Me.fax_gb.Text = "Information"
        '
        'fax_info
        '
        Me.fax_info.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.fax_info.Location = New System.Drawing.Point(20, 14)
        Me.fax_info.Name = "fax_info"
        Me.fax_info.Size = New System.Drawing.Size(443, 42)
        Me.fax_info.TabIndex = 0
        Me.fax_info.Text = "Please populate the fields below with the relevant details, then click Install to " & _
            "add fax functionality to the EDM system."
        '
        'fax_configgb
        '
        Me.fax_configgb.Controls.Add(Me.faxprefix)
        Me.fax_configgb.Controls.Add(Me.faxprefixtb)
        Me.fax_configgb.Controls.Add(Me.faxprefixcb)
        Me.fax_configgb.Controls.Add(Me.hostphonenumbertb)
        Me.fax_configgb.Controls.Add(Me.comport)
        Me.fax_configgb.Controls.Add(Me.faxservercomporttb)
        Me.fax_configgb.Controls.Add(Me.hostphone)
        Me.fax_configgb.Controls.Add(Me.faxserveraddresstb)
        Me.fax_configgb.Controls.Add(Me.faxserver)
        Me.fax_configgb.Location = New System.Drawing.Point(13, 81)
        Me.fax_configgb.Name = "fax_configgb"
        Me.fax_configgb.Size = New System.Drawing.Size(486, 135)
        Me.fax_configgb.TabIndex = 14
        Me.fax_configgb.TabStop = False
        Me.fax_configgb.Text = "Configuration"
        '
        'faxprefix
        '
        Me.faxprefix.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.faxprefix.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.faxprefix.Location = New System.Drawing.Point(6, 100)
        Me.faxprefix.Name = "faxprefix"
        Me.faxprefix.Size = New System.Drawing.Size(168, 13)
        Me.faxprefix.TabIndex = 19
        Me.faxprefix.TabStop = False
        Me.faxprefix.Text = "Prefix:"
        Me.faxprefix.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'faxprefixtb
        '
        Me.faxprefixtb.Location = New System.Drawing.Point(261, 98)
        Me.faxprefixtb.MaxLength = 10
        Me.faxprefixtb.Name = "faxprefixtb"
        Me.faxprefixtb.Size = New System.Drawing.Size(113, 20)
        Me.faxprefixtb.TabIndex = 5
        Me.faxprefixtb.Text = "9"
        Me.faxprefixtb.Visible = False
        '
        'faxprefixcb
        '
        Me.faxprefixcb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.faxprefixcb.FormattingEnabled = True
        Me.faxprefixcb.Location = New System.Drawing.Point(180, 97)
        Me.faxprefixcb.Name = "faxprefixcb"
        Me.faxprefixcb.Size = New System.Drawing.Size(75, 21)
        Me.faxprefixcb.TabIndex = 34
        '
        'hostphonenumbertb
        '
        Me.hostphonenumbertb.BackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.hostphonenumbertb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.hostphonenumbertb.Location = New System.Drawing.Point(6, 75)
        Me.hostphonenumbertb.Name = "hostphonenumbertb"
        Me.hostphonenumbertb.Size = New System.Drawing.Size(168, 13)
        Me.hostphonenumbertb.TabIndex = 16
        Me.hostphonenumbertb.TabStop = False
        Me.hostphonenumbertb.Text = "Host Phone Number:"
        Me.hostphonenumbertb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'comport
        '
        Me.comport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comport.FormattingEnabled = True
        Me.comport.Items.AddRange(New Object() {"nul"})
        Me.comport.Location = New System.Drawing.Point(180, 45)
        Me.comport.Name = "comport"
        Me.comport.Size = New System.Drawing.Size(194, 21)
        Me.comport.TabIndex = 32
        '
        'faxservercomporttb
        '
        Me.faxservercomporttb.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.faxservercomporttb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.faxservercomporttb.Location = New System.Drawing.Point(6, 48)
        Me.faxservercomporttb.Name = "faxservercomporttb"
        Me.faxservercomporttb.Size = New System.Drawing.Size(168, 13)
        Me.faxservercomporttb.TabIndex = 15
        Me.faxservercomporttb.TabStop = False
        Me.faxservercomporttb.Text = "COM Port:"
        Me.faxservercomporttb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'hostphone
        '
        Me.hostphone.Location = New System.Drawing.Point(180, 72)
        Me.hostphone.Name = "hostphone"
        Me.hostphone.Size = New System.Drawing.Size(194, 20)
        Me.hostphone.TabIndex = 33
        Me.hostphone.Text = "xx"
        '
        'faxserveraddresstb
        '
        Me.faxserveraddresstb.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.faxserveraddresstb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.faxserveraddresstb.Location = New System.Drawing.Point(6, 22)
        Me.faxserveraddresstb.Name = "faxserveraddresstb"
        Me.faxserveraddresstb.Size = New System.Drawing.Size(168, 13)
        Me.faxserveraddresstb.TabIndex = 14
        Me.faxserveraddresstb.TabStop = False
        Me.faxserveraddresstb.Text = "Fax Server Address:"
        Me.faxserveraddresstb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'faxserver
        '
        Me.faxserver.Location = New System.Drawing.Point(180, 19)
        Me.faxserver.Name = "faxserver"
        Me.faxserver.Size = New System.Drawing.Size(194, 20)
        Me.faxserver.TabIndex = 31
        '
        'PIASettings
        '
        Me.PIASettings.Controls.Add(Me.procexp)
        Me.PIASettings.Controls.Add(Me.ocrinstallbutton)
        Me.PIASettings.Controls.Add(Me.ocrclosebutton)
        Me.PIASettings.Controls.Add(Me.pia_configgb)
        Me.PIASettings.Controls.Add(Me.pia_infogb)
        Me.PIASettings.Location = New System.Drawing.Point(4, 22)
        Me.PIASettings.Name = "PIASettings"
        Me.PIASettings.Size = New System.Drawing.Size(512, 304)
        Me.PIASettings.TabIndex = 4
        Me.PIASettings.Text = "PIA"
        Me.PIASettings.UseVisualStyleBackColor = True
        '
        'procexp
        '
        Me.procexp.BackgroundImage = CType(resources.GetObject("procexp.BackgroundImage"), System.Drawing.Image)
        Me.procexp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.procexp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.procexp.Location = New System.Drawing.Point(313, 266)
        Me.procexp.Name = "procexp"
        Me.procexp.Size = New System.Drawing.Size(24, 23)
        Me.procexp.TabIndex = 41
        Me.ToolTip1.SetToolTip(Me.procexp, "Launch task manager to see processes and stop MSIEXEC to allow retrying the PIA i" & _
                "nstallation")
        Me.procexp.UseVisualStyleBackColor = True
        Me.procexp.Visible = False
        '
        'ocrinstallbutton
        '
        Me.ocrinstallbutton.Enabled = False
        Me.ocrinstallbutton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ocrinstallbutton.Location = New System.Drawing.Point(343, 266)
        Me.ocrinstallbutton.Name = "ocrinstallbutton"
        Me.ocrinstallbutton.Size = New System.Drawing.Size(75, 23)
        Me.ocrinstallbutton.TabIndex = 40
        Me.ocrinstallbutton.Text = "Install"
        Me.ocrinstallbutton.UseVisualStyleBackColor = True
        '
        'ocrclosebutton
        '
        Me.ocrclosebutton.Location = New System.Drawing.Point(424, 266)
        Me.ocrclosebutton.Name = "ocrclosebutton"
        Me.ocrclosebutton.Size = New System.Drawing.Size(75, 23)
        Me.ocrclosebutton.TabIndex = 0
        Me.ocrclosebutton.Text = "Close"
        Me.ocrclosebutton.UseVisualStyleBackColor = True
        '
        'pia_configgb
        '
        Me.pia_configgb.Controls.Add(Me.ocrappsservertb)
        Me.pia_configgb.Controls.Add(Me.x3appserverlabel)
        Me.pia_configgb.Controls.Add(Me.seconds)
        Me.pia_configgb.Controls.Add(Me.pdfpollingtb)
        Me.pia_configgb.Controls.Add(Me.TrackBar1)
        Me.pia_configgb.Controls.Add(Me.pfreqtb)
        Me.pia_configgb.Controls.Add(Me.pdfimporttb)
        Me.pia_configgb.Controls.Add(Me.browseforpdffileimportfolder)
        Me.pia_configgb.Controls.Add(Me.importfolder)
        Me.pia_configgb.Location = New System.Drawing.Point(13, 81)
        Me.pia_configgb.Name = "pia_configgb"
        Me.pia_configgb.Size = New System.Drawing.Size(486, 102)
        Me.pia_configgb.TabIndex = 17
        Me.pia_configgb.TabStop = False
        Me.pia_configgb.Text = "Configuration"
        '
        'ocrappsservertb
        '
        Me.ocrappsservertb.Location = New System.Drawing.Point(211, 19)
        Me.ocrappsservertb.Name = "ocrappsservertb"
        Me.ocrappsservertb.Size = New System.Drawing.Size(194, 20)
        Me.ocrappsservertb.TabIndex = 37
        '
        'x3appserverlabel
        '
        Me.x3appserverlabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.x3appserverlabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.x3appserverlabel.Location = New System.Drawing.Point(6, 20)
        Me.x3appserverlabel.Name = "x3appserverlabel"
        Me.x3appserverlabel.Size = New System.Drawing.Size(199, 17)
        Me.x3appserverlabel.TabIndex = 30
        Me.x3appserverlabel.Text = "Sage ERP X3 Application Server:"
        Me.x3appserverlabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'seconds
        '
        Me.seconds.BackColor = System.Drawing.Color.FromArgb(CType(CType(205, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.seconds.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.seconds.Location = New System.Drawing.Point(347, 70)
        Me.seconds.Name = "seconds"
        Me.seconds.Size = New System.Drawing.Size(58, 13)
        Me.seconds.TabIndex = 29
        Me.seconds.Text = "seconds"
        '
        'pdfpollingtb
        '
        Me.pdfpollingtb.BackColor = System.Drawing.Color.FromArgb(CType(CType(205, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.pdfpollingtb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.pdfpollingtb.Location = New System.Drawing.Point(320, 70)
        Me.pdfpollingtb.Name = "pdfpollingtb"
        Me.pdfpollingtb.Size = New System.Drawing.Size(24, 13)
        Me.pdfpollingtb.TabIndex = 28
        Me.pdfpollingtb.Text = "5"
        '
        'TrackBar1
        '
        Me.TrackBar1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TrackBar1.Location = New System.Drawing.Point(211, 69)
        Me.TrackBar1.Margin = New System.Windows.Forms.Padding(1)
        Me.TrackBar1.Maximum = 120
        Me.TrackBar1.Minimum = 5
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(105, 45)
        Me.TrackBar1.TabIndex = 27
        Me.TrackBar1.TickFrequency = 5
        Me.TrackBar1.Value = 5
        '
        'pfreqtb
        '
        Me.pfreqtb.BackColor = System.Drawing.Color.FromArgb(CType(CType(205, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.pfreqtb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.pfreqtb.Location = New System.Drawing.Point(6, 70)
        Me.pfreqtb.Name = "pfreqtb"
        Me.pfreqtb.Size = New System.Drawing.Size(199, 13)
        Me.pfreqtb.TabIndex = 26
        Me.pfreqtb.Text = "Polling Frequency:"
        Me.pfreqtb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'pdfimporttb
        '
        Me.pdfimporttb.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.pdfimporttb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.pdfimporttb.Location = New System.Drawing.Point(6, 48)
        Me.pdfimporttb.Name = "pdfimporttb"
        Me.pdfimporttb.Size = New System.Drawing.Size(169, 13)
        Me.pdfimporttb.TabIndex = 25
        Me.pdfimporttb.Text = "PDF Import Folder:"
        Me.pdfimporttb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'browseforpdffileimportfolder
        '
        Me.browseforpdffileimportfolder.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.browseforpdffileimportfolder.Location = New System.Drawing.Point(181, 43)
        Me.browseforpdffileimportfolder.Name = "browseforpdffileimportfolder"
        Me.browseforpdffileimportfolder.Size = New System.Drawing.Size(24, 23)
        Me.browseforpdffileimportfolder.TabIndex = 38
        Me.browseforpdffileimportfolder.Text = "..."
        Me.browseforpdffileimportfolder.UseVisualStyleBackColor = True
        '
        'importfolder
        '
        Me.importfolder.Location = New System.Drawing.Point(211, 45)
        Me.importfolder.Name = "importfolder"
        Me.importfolder.Size = New System.Drawing.Size(194, 20)
        Me.importfolder.TabIndex = 39
        '
        'pia_infogb
        '
        Me.pia_infogb.Controls.Add(Me.pia_infotext)
        Me.pia_infogb.Location = New System.Drawing.Point(13, 16)
        Me.pia_infogb.Name = "pia_infogb"
        Me.pia_infogb.Size = New System.Drawing.Size(486, 59)
        Me.pia_infogb.TabIndex = 16
        Me.pia_infogb.TabStop = False
        Me.pia_infogb.Text = "Information"
        '
        'pia_infotext
        '
        Me.pia_infotext.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.pia_infotext.Location = New System.Drawing.Point(20, 14)
        Me.pia_infotext.Name = "pia_infotext"
        Me.pia_infotext.Size = New System.Drawing.Size(445, 42)
        Me.pia_infotext.TabIndex = 0
        Me.pia_infotext.Text = "Please populate the fields below with the relevant details, then click Install to " & _
            "add Purchase Invoice Automation functionality to the EDM system."
        '
        'maintabcontrol
        '
        Me.maintabcontrol.Controls.Add(Me.appsserversetup)
        Me.maintabcontrol.Controls.Add(Me.clientsetup)
        Me.maintabcontrol.Location = New System.Drawing.Point(12, 152)
        Me.maintabcontrol.Name = "maintabcontrol"
        Me.maintabcontrol.SelectedIndex = 0
        Me.maintabcontrol.Size = New System.Drawing.Size(540, 369)
        Me.maintabcontrol.TabIndex = 36
        '
        'appsserversetup
        '
        Me.appsserversetup.Controls.Add(Me.subtabcontrol)
        Me.appsserversetup.Location = New System.Drawing.Point(4, 22)
        Me.appsserversetup.Name = "appsserversetup"
        Me.appsserversetup.Padding = New System.Windows.Forms.Padding(3)
        Me.appsserversetup.Size = New System.Drawing.Size(532, 343)
        Me.appsserversetup.TabIndex = 0
        Me.appsserversetup.Text = "Sage ERP X3 Application Server"
        Me.appsserversetup.UseVisualStyleBackColor = True
        '
        'clientsetup
        '
        Me.clientsetup.Controls.Add(Me.procexpclients)
        Me.clientsetup.Controls.Add(Me.clientcb)
        Me.clientsetup.Controls.Add(Me.clientconfigclosebutton)
        Me.clientsetup.Controls.Add(Me.clientconfiginstallbutton)
        Me.clientsetup.Controls.Add(Me.TreeView1)
        Me.clientsetup.Controls.Add(Me.clientconfig_emailgb)
        Me.clientsetup.Location = New System.Drawing.Point(4, 22)
        Me.clientsetup.Name = "clientsetup"
        Me.clientsetup.Padding = New System.Windows.Forms.Padding(3)
        Me.clientsetup.Size = New System.Drawing.Size(532, 343)
        Me.clientsetup.TabIndex = 1
        Me.clientsetup.Text = "Sage ERP X3 Client"
        Me.clientsetup.UseVisualStyleBackColor = True
        '
        'procexpclients
        '
        Me.procexpclients.BackgroundImage = CType(resources.GetObject("procexpclients.BackgroundImage"), System.Drawing.Image)
        Me.procexpclients.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.procexpclients.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.procexpclients.Location = New System.Drawing.Point(308, 302)
        Me.procexpclients.Name = "procexpclients"
        Me.procexpclients.Size = New System.Drawing.Size(24, 23)
        Me.procexpclients.TabIndex = 42
        Me.ToolTip1.SetToolTip(Me.procexpclients, "Launch task manager to see processes and stop MSIEXEC to allow retrying the clien" & _
                "t installation(s)")
        Me.procexpclients.UseVisualStyleBackColor = True
        Me.procexpclients.Visible = False
        '
        'clientcb
        '
        Me.clientcb.AutoSize = True
        Me.clientcb.Checked = True
        Me.clientcb.CheckState = System.Windows.Forms.CheckState.Checked
        Me.clientcb.Enabled = False
        Me.clientcb.Location = New System.Drawing.Point(39, 306)
        Me.clientcb.Name = "clientcb"
        Me.clientcb.Size = New System.Drawing.Size(154, 17)
        Me.clientcb.TabIndex = 38
        Me.clientcb.Text = "Create Desktop Shortcut(s)"
        Me.clientcb.UseVisualStyleBackColor = True
        '
        'clientconfigclosebutton
        '
        Me.clientconfigclosebutton.Location = New System.Drawing.Point(419, 302)
        Me.clientconfigclosebutton.Name = "clientconfigclosebutton"
        Me.clientconfigclosebutton.Size = New System.Drawing.Size(75, 23)
        Me.clientconfigclosebutton.TabIndex = 37
        Me.clientconfigclosebutton.Text = "Close"
        Me.clientconfigclosebutton.UseVisualStyleBackColor = True
        '
        'clientconfiginstallbutton
        '
        Me.clientconfiginstallbutton.Enabled = False
        Me.clientconfiginstallbutton.Location = New System.Drawing.Point(338, 302)
        Me.clientconfiginstallbutton.Name = "clientconfiginstallbutton"
        Me.clientconfiginstallbutton.Size = New System.Drawing.Size(75, 23)
        Me.clientconfiginstallbutton.TabIndex = 36
        Me.clientconfiginstallbutton.Text = "Install"
        Me.clientconfiginstallbutton.UseVisualStyleBackColor = True
        '
        'TreeView1
        '
        Me.TreeView1.CheckBoxes = True
        Me.TreeView1.Enabled = False
        Me.TreeView1.Indent = 25
        Me.TreeView1.ItemHeight = 18
        Me.TreeView1.Location = New System.Drawing.Point(39, 108)
        Me.TreeView1.Margin = New System.Windows.Forms.Padding(5)
        Me.TreeView1.Name = "TreeView1"
        TreeNode10.Checked = True
        TreeNode10.Name = "DbLogin Admin Console"
        TreeNode10.Text = "DbLogin Admin Console"
        TreeNode11.Checked = True
        TreeNode11.Name = "BLOB Type Manager"
        TreeNode11.Text = "BLOB Type Manager"
        TreeNode12.Checked = True
        TreeNode12.Name = "DbDeposit"
        TreeNode12.Text = "DbDeposit"
        TreeNode13.Checked = True
        TreeNode13.Name = "DbScanner"
        TreeNode13.Text = "DbScanner"
        TreeNode14.Checked = True
        TreeNode14.Name = "DbArchive"
        TreeNode14.Text = "DbArchive"
        TreeNode15.Checked = True
        TreeNode15.Name = "SolviFen"
        TreeNode15.Text = "SolviFen"
        TreeNode16.Checked = True
        TreeNode16.Name = "DbMail"
        TreeNode16.Text = "DbMail"
        TreeNode17.Checked = True
        TreeNode17.Name = "DbCapture Interactive Client"
        TreeNode17.Text = "DbCapture Interactive Client"
        TreeNode18.Checked = True
        TreeNode18.Name = "DbCapture Admin Client"
        TreeNode18.Text = "DbCapture Admin Client"
        Me.TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode10, TreeNode14, TreeNode15, TreeNode16, TreeNode17, TreeNode18})
        Me.TreeView1.ShowNodeToolTips = True
        Me.TreeView1.Size = New System.Drawing.Size(455, 186)
        Me.TreeView1.TabIndex = 35
        '
        'clientconfig_emailgb
        '
        Me.clientconfig_emailgb.Controls.Add(Me.clientcheckbutton)
        Me.clientconfig_emailgb.Controls.Add(Me.appsserver)
        Me.clientconfig_emailgb.Controls.Add(Me.x3appsaddresstextbox)
        Me.clientconfig_emailgb.Controls.Add(Me.mailsystemtb)
        Me.clientconfig_emailgb.Controls.Add(Me.mailsystemcb)
        Me.clientconfig_emailgb.Location = New System.Drawing.Point(39, 16)
        Me.clientconfig_emailgb.Name = "clientconfig_emailgb"
        Me.clientconfig_emailgb.Size = New System.Drawing.Size(455, 84)
        Me.clientconfig_emailgb.TabIndex = 34
        Me.clientconfig_emailgb.TabStop = False
        Me.clientconfig_emailgb.Text = "Configuration"
        '
        'clientcheckbutton
        '
        Me.clientcheckbutton.Enabled = False
        Me.clientcheckbutton.Location = New System.Drawing.Point(364, 44)
        Me.clientcheckbutton.Name = "clientcheckbutton"
        Me.clientcheckbutton.Size = New System.Drawing.Size(75, 23)
        Me.clientcheckbutton.TabIndex = 6
        Me.clientcheckbutton.Text = "Check"
        Me.ToolTip1.SetToolTip(Me.clientcheckbutton, "Click here to query the Sage ERP X3 Application server for licenced clients")
        Me.clientcheckbutton.UseVisualStyleBackColor = True
        '
        'appsserver
        '
        Me.appsserver.Location = New System.Drawing.Point(202, 46)
        Me.appsserver.Name = "appsserver"
        Me.appsserver.Size = New System.Drawing.Size(156, 20)
        Me.appsserver.TabIndex = 5
        '
        'x3appsaddresstextbox
        '
        Me.x3appsaddresstextbox.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.x3appsaddresstextbox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.x3appsaddresstextbox.Location = New System.Drawing.Point(6, 49)
        Me.x3appsaddresstextbox.Name = "x3appsaddresstextbox"
        Me.x3appsaddresstextbox.Size = New System.Drawing.Size(191, 13)
        Me.x3appsaddresstextbox.TabIndex = 4
        Me.x3appsaddresstextbox.TabStop = False
        Me.x3appsaddresstextbox.Text = "Sage ERP X3 Application Server:"
        Me.x3appsaddresstextbox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'mailsystemtb
        '
        Me.mailsystemtb.BackColor = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(226, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.mailsystemtb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mailsystemtb.Location = New System.Drawing.Point(6, 22)
        Me.mailsystemtb.Name = "mailsystemtb"
        Me.mailsystemtb.Size = New System.Drawing.Size(190, 13)
        Me.mailsystemtb.TabIndex = 3
        Me.mailsystemtb.TabStop = False
        Me.mailsystemtb.Text = "Mail System:"
        Me.mailsystemtb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'mailsystemcb
        '
        Me.mailsystemcb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.mailsystemcb.FormattingEnabled = True
        Me.mailsystemcb.Items.AddRange(New Object() {"Windows", "UNIX"})
        Me.mailsystemcb.Location = New System.Drawing.Point(202, 19)
        Me.mailsystemcb.Name = "mailsystemcb"
        Me.mailsystemcb.Size = New System.Drawing.Size(156, 21)
        Me.mailsystemcb.TabIndex = 1
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripToolStripProgressBar1, Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 531)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 11, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(563, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 37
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
        'installingmessage
        '
        Me.installingmessage.Location = New System.Drawing.Point(26, 32)
        Me.installingmessage.Name = "installingmessage"
        Me.installingmessage.Size = New System.Drawing.Size(92, 20)
        Me.installingmessage.TabIndex = 38
        Me.installingmessage.Visible = False
        '
        'calsfound
        '
        Me.calsfound.Location = New System.Drawing.Point(26, 84)
        Me.calsfound.Multiline = True
        Me.calsfound.Name = "calsfound"
        Me.calsfound.Size = New System.Drawing.Size(92, 21)
        Me.calsfound.TabIndex = 39
        Me.calsfound.Visible = False
        '
        'docinstalled
        '
        Me.docinstalled.Location = New System.Drawing.Point(26, 58)
        Me.docinstalled.Name = "docinstalled"
        Me.docinstalled.Size = New System.Drawing.Size(92, 20)
        Me.docinstalled.TabIndex = 40
        Me.docinstalled.Visible = False
        '
        'sagex3apache
        '
        Me.sagex3apache.Location = New System.Drawing.Point(26, 111)
        Me.sagex3apache.Name = "sagex3apache"
        Me.sagex3apache.Size = New System.Drawing.Size(92, 20)
        Me.sagex3apache.TabIndex = 41
        Me.sagex3apache.Visible = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ViewToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(563, 24)
        Me.MenuStrip1.TabIndex = 42
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(92, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DocumentationToolStripMenuItem, Me.InstallationLogToolStripMenuItem, Me.OSPToolStripMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.ViewToolStripMenuItem.Text = "View"
        '
        'DocumentationToolStripMenuItem
        '
        Me.DocumentationToolStripMenuItem.Name = "DocumentationToolStripMenuItem"
        Me.DocumentationToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.DocumentationToolStripMenuItem.Text = "Documentation"
        '
        'InstallationLogToolStripMenuItem
        '
        Me.InstallationLogToolStripMenuItem.Name = "InstallationLogToolStripMenuItem"
        Me.InstallationLogToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.InstallationLogToolStripMenuItem.Text = "Installation Log"
        Me.InstallationLogToolStripMenuItem.Visible = False
        '
        'OSPToolStripMenuItem
        '
        Me.OSPToolStripMenuItem.Name = "OSPToolStripMenuItem"
        Me.OSPToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.OSPToolStripMenuItem.Text = "OSP"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'foldersxmltb
        '
        Me.foldersxmltb.Location = New System.Drawing.Point(124, 32)
        Me.foldersxmltb.Name = "foldersxmltb"
        Me.foldersxmltb.Size = New System.Drawing.Size(92, 20)
        Me.foldersxmltb.TabIndex = 43
        Me.foldersxmltb.Visible = False
        '
        'architec
        '
        Me.architec.Location = New System.Drawing.Point(124, 58)
        Me.architec.Name = "architec"
        Me.architec.Size = New System.Drawing.Size(100, 20)
        Me.architec.TabIndex = 44
        Me.architec.Visible = False
        '
        'install
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(563, 553)
        Me.Controls.Add(Me.architec)
        Me.Controls.Add(Me.foldersxmltb)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.sagex3apache)
        Me.Controls.Add(Me.docinstalled)
        Me.Controls.Add(Me.calsfound)
        Me.Controls.Add(Me.installingmessage)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.maintabcontrol)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "install"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.x3serverssetupgb.ResumeLayout(False)
        Me.x3serverssetupgb.PerformLayout()
        CType(Me.wserverpbox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pserverpbox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.subtabcontrol.ResumeLayout(False)
        Me.ServerSettings.ResumeLayout(False)
        Me.setupinfogb.ResumeLayout(False)
        Me.FolderSettings.ResumeLayout(False)
        Me.folderinfogb.ResumeLayout(False)
        Me.folderpcd.ResumeLayout(False)
        Me.folderpcd.PerformLayout()
        Me.Database.ResumeLayout(False)
        Me.sqlgb.ResumeLayout(False)
        Me.sqlgb.PerformLayout()
        Me.dbinfogb.ResumeLayout(False)
        Me.dbinfogb.PerformLayout()
        Me.MailSettings.ResumeLayout(False)
        Me.email_infogb.ResumeLayout(False)
        Me.email_configgb.ResumeLayout(False)
        Me.email_configgb.PerformLayout()
        CType(Me.mailserverreplyibutton, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mailserveributton, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mailserveradminibutton, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FaxSettings.ResumeLayout(False)
        Me.fax_gb.ResumeLayout(False)
        Me.fax_configgb.ResumeLayout(False)
        Me.fax_configgb.PerformLayout()
        Me.PIASettings.ResumeLayout(False)
        Me.pia_configgb.ResumeLayout(False)
        Me.pia_configgb.PerformLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pia_infogb.ResumeLayout(False)
        Me.maintabcontrol.ResumeLayout(False)
        Me.appsserversetup.ResumeLayout(False)
        Me.clientsetup.ResumeLayout(False)
        Me.clientsetup.PerformLayout()
        Me.clientconfig_emailgb.ResumeLayout(False)
        Me.clientconfig_emailgb.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
