<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class updatemode
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(updatemode))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.actualinstalldir = New System.Windows.Forms.TextBox
        Me.closebutton = New System.Windows.Forms.Button
        Me.updatedtb = New System.Windows.Forms.TextBox
        Me.dbwebqdotini = New System.Windows.Forms.TextBox
        Me.updatebutton = New System.Windows.Forms.Button
        Me.r10installedalready = New System.Windows.Forms.TextBox
        Me.solugb = New System.Windows.Forms.GroupBox
        Me.browseforsollutionsxml = New System.Windows.Forms.Button
        Me.solutionsxmltb = New System.Windows.Forms.TextBox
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
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.x3webservername = New System.Windows.Forms.TextBox
        Me.x3webserverport = New System.Windows.Forms.TextBox
        Me.x3printservername = New System.Windows.Forms.TextBox
        Me.x3printserverport = New System.Windows.Forms.TextBox
        Me.foldersxmltb = New System.Windows.Forms.TextBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.backbutton = New System.Windows.Forms.Button
        Me.advancedbutton = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.solugb.SuspendLayout()
        Me.folderpcd.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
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
        Me.PictureBox1.TabIndex = 7
        Me.PictureBox1.TabStop = False
        '
        'actualinstalldir
        '
        Me.actualinstalldir.Location = New System.Drawing.Point(422, 74)
        Me.actualinstalldir.Name = "actualinstalldir"
        Me.actualinstalldir.Size = New System.Drawing.Size(100, 20)
        Me.actualinstalldir.TabIndex = 32
        Me.actualinstalldir.Visible = False
        '
        'closebutton
        '
        Me.closebutton.Location = New System.Drawing.Point(477, 390)
        Me.closebutton.Name = "closebutton"
        Me.closebutton.Size = New System.Drawing.Size(75, 23)
        Me.closebutton.TabIndex = 27
        Me.closebutton.Text = "Close"
        Me.closebutton.UseVisualStyleBackColor = True
        '
        'updatedtb
        '
        Me.updatedtb.Location = New System.Drawing.Point(316, 22)
        Me.updatedtb.Name = "updatedtb"
        Me.updatedtb.Size = New System.Drawing.Size(100, 20)
        Me.updatedtb.TabIndex = 31
        Me.updatedtb.Visible = False
        '
        'dbwebqdotini
        '
        Me.dbwebqdotini.Location = New System.Drawing.Point(422, 22)
        Me.dbwebqdotini.Name = "dbwebqdotini"
        Me.dbwebqdotini.Size = New System.Drawing.Size(100, 20)
        Me.dbwebqdotini.TabIndex = 34
        Me.dbwebqdotini.Visible = False
        '
        'updatebutton
        '
        Me.updatebutton.Enabled = False
        Me.updatebutton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.updatebutton.Location = New System.Drawing.Point(343, 390)
        Me.updatebutton.Name = "updatebutton"
        Me.updatebutton.Size = New System.Drawing.Size(128, 23)
        Me.updatebutton.TabIndex = 26
        Me.updatebutton.Text = "Update"
        Me.updatebutton.UseVisualStyleBackColor = True
        '
        'r10installedalready
        '
        Me.r10installedalready.Location = New System.Drawing.Point(237, 48)
        Me.r10installedalready.Name = "r10installedalready"
        Me.r10installedalready.Size = New System.Drawing.Size(100, 20)
        Me.r10installedalready.TabIndex = 35
        Me.r10installedalready.Visible = False
        '
        'solugb
        '
        Me.solugb.Controls.Add(Me.browseforsollutionsxml)
        Me.solugb.Controls.Add(Me.solutionsxmltb)
        Me.solugb.Location = New System.Drawing.Point(12, 137)
        Me.solugb.Name = "solugb"
        Me.solugb.Size = New System.Drawing.Size(540, 78)
        Me.solugb.TabIndex = 37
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
        Me.folderpcd.TabIndex = 38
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
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'x3webservername
        '
        Me.x3webservername.Location = New System.Drawing.Point(211, 100)
        Me.x3webservername.Name = "x3webservername"
        Me.x3webservername.Size = New System.Drawing.Size(136, 20)
        Me.x3webservername.TabIndex = 41
        Me.x3webservername.Visible = False
        '
        'x3webserverport
        '
        Me.x3webserverport.Location = New System.Drawing.Point(343, 74)
        Me.x3webserverport.MaxLength = 8
        Me.x3webserverport.Name = "x3webserverport"
        Me.x3webserverport.Size = New System.Drawing.Size(48, 20)
        Me.x3webserverport.TabIndex = 42
        Me.x3webserverport.Visible = False
        '
        'x3printservername
        '
        Me.x3printservername.Location = New System.Drawing.Point(178, 74)
        Me.x3printservername.Name = "x3printservername"
        Me.x3printservername.Size = New System.Drawing.Size(136, 20)
        Me.x3printservername.TabIndex = 39
        Me.x3printservername.Visible = False
        '
        'x3printserverport
        '
        Me.x3printserverport.Location = New System.Drawing.Point(343, 48)
        Me.x3printserverport.MaxLength = 8
        Me.x3printserverport.Name = "x3printserverport"
        Me.x3printserverport.Size = New System.Drawing.Size(48, 20)
        Me.x3printserverport.TabIndex = 40
        Me.x3printserverport.Visible = False
        '
        'foldersxmltb
        '
        Me.foldersxmltb.Location = New System.Drawing.Point(422, 48)
        Me.foldersxmltb.Name = "foldersxmltb"
        Me.foldersxmltb.Size = New System.Drawing.Size(100, 20)
        Me.foldersxmltb.TabIndex = 44
        Me.foldersxmltb.Visible = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.White
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(35, 56)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(37, 34)
        Me.PictureBox2.TabIndex = 46
        Me.PictureBox2.TabStop = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripToolStripProgressBar1, Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 430)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 11, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(563, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 47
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
        'backbutton
        '
        Me.backbutton.Location = New System.Drawing.Point(262, 390)
        Me.backbutton.Name = "backbutton"
        Me.backbutton.Size = New System.Drawing.Size(75, 23)
        Me.backbutton.TabIndex = 48
        Me.backbutton.Text = "< Back"
        Me.backbutton.UseVisualStyleBackColor = True
        '
        'advancedbutton
        '
        Me.advancedbutton.Enabled = False
        Me.advancedbutton.Location = New System.Drawing.Point(12, 390)
        Me.advancedbutton.Name = "advancedbutton"
        Me.advancedbutton.Size = New System.Drawing.Size(75, 23)
        Me.advancedbutton.TabIndex = 49
        Me.advancedbutton.Text = "Advanced"
        Me.advancedbutton.UseVisualStyleBackColor = True
        '
        'updatemode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(563, 452)
        Me.Controls.Add(Me.advancedbutton)
        Me.Controls.Add(Me.backbutton)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.foldersxmltb)
        Me.Controls.Add(Me.x3webservername)
        Me.Controls.Add(Me.x3webserverport)
        Me.Controls.Add(Me.x3printservername)
        Me.Controls.Add(Me.x3printserverport)
        Me.Controls.Add(Me.folderpcd)
        Me.Controls.Add(Me.solugb)
        Me.Controls.Add(Me.actualinstalldir)
        Me.Controls.Add(Me.closebutton)
        Me.Controls.Add(Me.updatedtb)
        Me.Controls.Add(Me.dbwebqdotini)
        Me.Controls.Add(Me.updatebutton)
        Me.Controls.Add(Me.r10installedalready)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "updatemode"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.solugb.ResumeLayout(False)
        Me.solugb.PerformLayout()
        Me.folderpcd.ResumeLayout(False)
        Me.folderpcd.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents actualinstalldir As System.Windows.Forms.TextBox
    Friend WithEvents closebutton As System.Windows.Forms.Button
    Friend WithEvents updatedtb As System.Windows.Forms.TextBox
    Friend WithEvents dbwebqdotini As System.Windows.Forms.TextBox
    Friend WithEvents updatebutton As System.Windows.Forms.Button
    Friend WithEvents r10installedalready As System.Windows.Forms.TextBox
    Friend WithEvents solugb As System.Windows.Forms.GroupBox
    Friend WithEvents browseforsollutionsxml As System.Windows.Forms.Button
    Friend WithEvents solutionsxmltb As System.Windows.Forms.TextBox
    Friend WithEvents folderpcd As System.Windows.Forms.GroupBox
    Friend WithEvents folderpoolpwd As System.Windows.Forms.TextBox
    Friend WithEvents folderpooluser As System.Windows.Forms.TextBox
    Friend WithEvents folderlang As System.Windows.Forms.TextBox
    Friend WithEvents folderfoldertb As System.Windows.Forms.TextBox
    Friend WithEvents folderaliasname As System.Windows.Forms.TextBox
    Friend WithEvents langcbbox As System.Windows.Forms.ComboBox
    Friend WithEvents poolaliaspass As System.Windows.Forms.TextBox
    Friend WithEvents poolaliascb As System.Windows.Forms.ComboBox
    Friend WithEvents poolaliasuser As System.Windows.Forms.TextBox
    Friend WithEvents poolaliasname As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents x3webservername As System.Windows.Forms.TextBox
    Friend WithEvents x3webserverport As System.Windows.Forms.TextBox
    Friend WithEvents x3printservername As System.Windows.Forms.TextBox
    Friend WithEvents x3printserverport As System.Windows.Forms.TextBox
    Friend WithEvents foldersxmltb As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents backbutton As System.Windows.Forms.Button
    Friend WithEvents advancedbutton As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
