<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mail_advanced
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mail_advanced))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.mailadvancedlogogb = New System.Windows.Forms.GroupBox
        Me.plsconfirm = New System.Windows.Forms.TextBox
        Me.logoimage = New System.Windows.Forms.TextBox
        Me.mailadvanceddrgb = New System.Windows.Forms.GroupBox
        Me.sqtb = New System.Windows.Forms.TextBox
        Me.sotb = New System.Windows.Forms.TextBox
        Me.sitb = New System.Windows.Forms.TextBox
        Me.postb = New System.Windows.Forms.TextBox
        Me.sqemail = New System.Windows.Forms.TextBox
        Me.soemail = New System.Windows.Forms.TextBox
        Me.siemail = New System.Windows.Forms.TextBox
        Me.poemail = New System.Windows.Forms.TextBox
        Me.maillogoadvancedapply = New System.Windows.Forms.Button
        Me.maillogoadvancedclose = New System.Windows.Forms.Button
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.authgb = New System.Windows.Forms.GroupBox
        Me.mailserverauthpw = New System.Windows.Forms.TextBox
        Me.mailserverauthddtb = New System.Windows.Forms.TextBox
        Me.securitycombo = New System.Windows.Forms.ComboBox
        Me.mailserverauthun = New System.Windows.Forms.TextBox
        Me.authpwd = New System.Windows.Forms.TextBox
        Me.authun = New System.Windows.Forms.TextBox
        Me.testlogo = New System.Windows.Forms.Button
        Me.maildefemailadvancedclose = New System.Windows.Forms.Button
        Me.maildefreplyadvancedapply = New System.Windows.Forms.Button
        Me.mailadvancedclose = New System.Windows.Forms.Button
        Me.mailadvancedapply = New System.Windows.Forms.Button
        Me.email_infogb = New System.Windows.Forms.GroupBox
        Me.email_info_text = New System.Windows.Forms.Label
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mailadvancedlogogb.SuspendLayout()
        Me.mailadvanceddrgb.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.authgb.SuspendLayout()
        Me.email_infogb.SuspendLayout()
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
        'mailadvancedlogogb
        '
        Me.mailadvancedlogogb.Controls.Add(Me.plsconfirm)
        Me.mailadvancedlogogb.Controls.Add(Me.logoimage)
        Me.mailadvancedlogogb.Location = New System.Drawing.Point(12, 219)
        Me.mailadvancedlogogb.Name = "mailadvancedlogogb"
        Me.mailadvancedlogogb.Size = New System.Drawing.Size(540, 54)
        Me.mailadvancedlogogb.TabIndex = 33
        Me.mailadvancedlogogb.TabStop = False
        Me.mailadvancedlogogb.Text = "Company Logo Location"
        Me.ToolTip1.SetToolTip(Me.mailadvancedlogogb, "This logo will appear at the bottom of outgoing emails")
        '
        'plsconfirm
        '
        Me.plsconfirm.BackColor = System.Drawing.Color.WhiteSmoke
        Me.plsconfirm.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.plsconfirm.Location = New System.Drawing.Point(18, 23)
        Me.plsconfirm.Name = "plsconfirm"
        Me.plsconfirm.Size = New System.Drawing.Size(144, 13)
        Me.plsconfirm.TabIndex = 65
        Me.plsconfirm.TabStop = False
        Me.plsconfirm.Text = "Please Confirm:"
        Me.plsconfirm.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'logoimage
        '
        Me.logoimage.Location = New System.Drawing.Point(168, 20)
        Me.logoimage.Name = "logoimage"
        Me.logoimage.Size = New System.Drawing.Size(291, 20)
        Me.logoimage.TabIndex = 1
        '
        'mailadvanceddrgb
        '
        Me.mailadvanceddrgb.Controls.Add(Me.sqtb)
        Me.mailadvanceddrgb.Controls.Add(Me.sotb)
        Me.mailadvanceddrgb.Controls.Add(Me.sitb)
        Me.mailadvanceddrgb.Controls.Add(Me.postb)
        Me.mailadvanceddrgb.Controls.Add(Me.sqemail)
        Me.mailadvanceddrgb.Controls.Add(Me.soemail)
        Me.mailadvanceddrgb.Controls.Add(Me.siemail)
        Me.mailadvanceddrgb.Controls.Add(Me.poemail)
        Me.mailadvanceddrgb.Location = New System.Drawing.Point(12, 308)
        Me.mailadvanceddrgb.Name = "mailadvanceddrgb"
        Me.mailadvanceddrgb.Size = New System.Drawing.Size(540, 133)
        Me.mailadvanceddrgb.TabIndex = 34
        Me.mailadvanceddrgb.TabStop = False
        Me.mailadvanceddrgb.Text = "Backup Reply Email Addresses"
        Me.ToolTip1.SetToolTip(Me.mailadvanceddrgb, "Assign a backup reply email address to each of the standard outbound document type" & _
                "s which will be used if the report has not been amended")
        '
        'sqtb
        '
        Me.sqtb.BackColor = System.Drawing.Color.WhiteSmoke
        Me.sqtb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sqtb.Location = New System.Drawing.Point(18, 101)
        Me.sqtb.Name = "sqtb"
        Me.sqtb.Size = New System.Drawing.Size(144, 13)
        Me.sqtb.TabIndex = 69
        Me.sqtb.TabStop = False
        Me.sqtb.Text = "Sales Quotations:"
        Me.sqtb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'sotb
        '
        Me.sotb.BackColor = System.Drawing.Color.WhiteSmoke
        Me.sotb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sotb.Location = New System.Drawing.Point(18, 75)
        Me.sotb.Name = "sotb"
        Me.sotb.Size = New System.Drawing.Size(144, 13)
        Me.sotb.TabIndex = 68
        Me.sotb.TabStop = False
        Me.sotb.Text = "Sales Orders:"
        Me.sotb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'sitb
        '
        Me.sitb.BackColor = System.Drawing.Color.WhiteSmoke
        Me.sitb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sitb.Location = New System.Drawing.Point(18, 49)
        Me.sitb.Name = "sitb"
        Me.sitb.Size = New System.Drawing.Size(144, 13)
        Me.sitb.TabIndex = 67
        Me.sitb.TabStop = False
        Me.sitb.Text = "Sales Invoices:"
        Me.sitb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'postb
        '
        Me.postb.BackColor = System.Drawing.Color.WhiteSmoke
        Me.postb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.postb.Location = New System.Drawing.Point(18, 22)
        Me.postb.Name = "postb"
        Me.postb.Size = New System.Drawing.Size(144, 13)
        Me.postb.TabIndex = 66
        Me.postb.TabStop = False
        Me.postb.Text = "Purchase Orders:"
        Me.postb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'sqemail
        '
        Me.sqemail.Location = New System.Drawing.Point(168, 98)
        Me.sqemail.Name = "sqemail"
        Me.sqemail.Size = New System.Drawing.Size(291, 20)
        Me.sqemail.TabIndex = 8
        '
        'soemail
        '
        Me.soemail.Location = New System.Drawing.Point(168, 72)
        Me.soemail.Name = "soemail"
        Me.soemail.Size = New System.Drawing.Size(291, 20)
        Me.soemail.TabIndex = 7
        '
        'siemail
        '
        Me.siemail.Location = New System.Drawing.Point(168, 46)
        Me.siemail.Name = "siemail"
        Me.siemail.Size = New System.Drawing.Size(291, 20)
        Me.siemail.TabIndex = 6
        '
        'poemail
        '
        Me.poemail.Location = New System.Drawing.Point(168, 19)
        Me.poemail.Name = "poemail"
        Me.poemail.Size = New System.Drawing.Size(291, 20)
        Me.poemail.TabIndex = 5
        '
        'maillogoadvancedapply
        '
        Me.maillogoadvancedapply.Enabled = False
        Me.maillogoadvancedapply.Location = New System.Drawing.Point(397, 279)
        Me.maillogoadvancedapply.Name = "maillogoadvancedapply"
        Me.maillogoadvancedapply.Size = New System.Drawing.Size(75, 23)
        Me.maillogoadvancedapply.TabIndex = 3
        Me.maillogoadvancedapply.Text = "Apply"
        Me.maillogoadvancedapply.UseVisualStyleBackColor = True
        '
        'maillogoadvancedclose
        '
        Me.maillogoadvancedclose.Location = New System.Drawing.Point(478, 279)
        Me.maillogoadvancedclose.Name = "maillogoadvancedclose"
        Me.maillogoadvancedclose.Size = New System.Drawing.Size(75, 23)
        Me.maillogoadvancedclose.TabIndex = 4
        Me.maillogoadvancedclose.Text = "Close"
        Me.maillogoadvancedclose.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripToolStripProgressBar1, Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 631)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 11, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(565, 22)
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
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'authgb
        '
        Me.authgb.Controls.Add(Me.mailserverauthpw)
        Me.authgb.Controls.Add(Me.mailserverauthddtb)
        Me.authgb.Controls.Add(Me.securitycombo)
        Me.authgb.Controls.Add(Me.mailserverauthun)
        Me.authgb.Controls.Add(Me.authpwd)
        Me.authgb.Controls.Add(Me.authun)
        Me.authgb.Location = New System.Drawing.Point(12, 476)
        Me.authgb.Name = "authgb"
        Me.authgb.Size = New System.Drawing.Size(540, 113)
        Me.authgb.TabIndex = 67
        Me.authgb.TabStop = False
        Me.authgb.Text = "Mail Server Authentication"
        Me.ToolTip1.SetToolTip(Me.authgb, "If the mail server requires authentication, enter the details")
        '
        'mailserverauthpw
        '
        Me.mailserverauthpw.BackColor = System.Drawing.Color.WhiteSmoke
        Me.mailserverauthpw.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mailserverauthpw.Location = New System.Drawing.Point(18, 76)
        Me.mailserverauthpw.Name = "mailserverauthpw"
        Me.mailserverauthpw.Size = New System.Drawing.Size(144, 13)
        Me.mailserverauthpw.TabIndex = 69
        Me.mailserverauthpw.TabStop = False
        Me.mailserverauthpw.Text = "Password:"
        Me.mailserverauthpw.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'mailserverauthddtb
        '
        Me.mailserverauthddtb.BackColor = System.Drawing.Color.WhiteSmoke
        Me.mailserverauthddtb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mailserverauthddtb.Location = New System.Drawing.Point(18, 22)
        Me.mailserverauthddtb.Name = "mailserverauthddtb"
        Me.mailserverauthddtb.Size = New System.Drawing.Size(144, 13)
        Me.mailserverauthddtb.TabIndex = 68
        Me.mailserverauthddtb.TabStop = False
        Me.mailserverauthddtb.Text = "Authentication:"
        Me.mailserverauthddtb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'securitycombo
        '
        Me.securitycombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.securitycombo.FormattingEnabled = True
        Me.securitycombo.Location = New System.Drawing.Point(168, 19)
        Me.securitycombo.Name = "securitycombo"
        Me.securitycombo.Size = New System.Drawing.Size(186, 21)
        Me.securitycombo.TabIndex = 12
        '
        'mailserverauthun
        '
        Me.mailserverauthun.BackColor = System.Drawing.Color.WhiteSmoke
        Me.mailserverauthun.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mailserverauthun.Location = New System.Drawing.Point(18, 49)
        Me.mailserverauthun.Name = "mailserverauthun"
        Me.mailserverauthun.Size = New System.Drawing.Size(144, 13)
        Me.mailserverauthun.TabIndex = 66
        Me.mailserverauthun.TabStop = False
        Me.mailserverauthun.Text = "Username:"
        Me.mailserverauthun.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'authpwd
        '
        Me.authpwd.Location = New System.Drawing.Point(168, 73)
        Me.authpwd.Name = "authpwd"
        Me.authpwd.Size = New System.Drawing.Size(291, 20)
        Me.authpwd.TabIndex = 14
        '
        'authun
        '
        Me.authun.Location = New System.Drawing.Point(168, 46)
        Me.authun.Name = "authun"
        Me.authun.Size = New System.Drawing.Size(291, 20)
        Me.authun.TabIndex = 13
        '
        'testlogo
        '
        Me.testlogo.BackgroundImage = CType(resources.GetObject("testlogo.BackgroundImage"), System.Drawing.Image)
        Me.testlogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.testlogo.Enabled = False
        Me.testlogo.Location = New System.Drawing.Point(368, 279)
        Me.testlogo.Name = "testlogo"
        Me.testlogo.Size = New System.Drawing.Size(23, 23)
        Me.testlogo.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.testlogo, "Test before applying ensuring it is suitable for your emails")
        Me.testlogo.UseVisualStyleBackColor = True
        '
        'maildefemailadvancedclose
        '
        Me.maildefemailadvancedclose.Location = New System.Drawing.Point(477, 447)
        Me.maildefemailadvancedclose.Name = "maildefemailadvancedclose"
        Me.maildefemailadvancedclose.Size = New System.Drawing.Size(75, 23)
        Me.maildefemailadvancedclose.TabIndex = 10
        Me.maildefemailadvancedclose.Text = "Close"
        Me.maildefemailadvancedclose.UseVisualStyleBackColor = True
        '
        'maildefreplyadvancedapply
        '
        Me.maildefreplyadvancedapply.Enabled = False
        Me.maildefreplyadvancedapply.Location = New System.Drawing.Point(396, 447)
        Me.maildefreplyadvancedapply.Name = "maildefreplyadvancedapply"
        Me.maildefreplyadvancedapply.Size = New System.Drawing.Size(75, 23)
        Me.maildefreplyadvancedapply.TabIndex = 9
        Me.maildefreplyadvancedapply.Text = "Apply"
        Me.maildefreplyadvancedapply.UseVisualStyleBackColor = True
        '
        'mailadvancedclose
        '
        Me.mailadvancedclose.Location = New System.Drawing.Point(477, 595)
        Me.mailadvancedclose.Name = "mailadvancedclose"
        Me.mailadvancedclose.Size = New System.Drawing.Size(75, 23)
        Me.mailadvancedclose.TabIndex = 16
        Me.mailadvancedclose.Text = "Close"
        Me.mailadvancedclose.UseVisualStyleBackColor = True
        '
        'mailadvancedapply
        '
        Me.mailadvancedapply.Enabled = False
        Me.mailadvancedapply.Location = New System.Drawing.Point(396, 595)
        Me.mailadvancedapply.Name = "mailadvancedapply"
        Me.mailadvancedapply.Size = New System.Drawing.Size(75, 23)
        Me.mailadvancedapply.TabIndex = 15
        Me.mailadvancedapply.Text = "Apply"
        Me.mailadvancedapply.UseVisualStyleBackColor = True
        '
        'email_infogb
        '
        Me.email_infogb.Controls.Add(Me.email_info_text)
        Me.email_infogb.Location = New System.Drawing.Point(12, 137)
        Me.email_infogb.Name = "email_infogb"
        Me.email_infogb.Size = New System.Drawing.Size(540, 76)
        Me.email_infogb.TabIndex = 68
        Me.email_infogb.TabStop = False
        Me.email_infogb.Text = "Information"
        '
        'email_info_text
        '
        Me.email_info_text.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.email_info_text.Location = New System.Drawing.Point(15, 20)
        Me.email_info_text.Name = "email_info_text"
        Me.email_info_text.Size = New System.Drawing.Size(512, 44)
        Me.email_info_text.TabIndex = 0
        Me.email_info_text.Text = "Please configure any of the three optional email enhancements below. Consult the " & _
            "documentation for details on each setting."
        '
        'mail_advanced
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(565, 653)
        Me.Controls.Add(Me.email_infogb)
        Me.Controls.Add(Me.testlogo)
        Me.Controls.Add(Me.mailadvancedclose)
        Me.Controls.Add(Me.mailadvancedapply)
        Me.Controls.Add(Me.maildefemailadvancedclose)
        Me.Controls.Add(Me.maildefreplyadvancedapply)
        Me.Controls.Add(Me.authgb)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.maillogoadvancedclose)
        Me.Controls.Add(Me.maillogoadvancedapply)
        Me.Controls.Add(Me.mailadvanceddrgb)
        Me.Controls.Add(Me.mailadvancedlogogb)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "mail_advanced"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mailadvancedlogogb.ResumeLayout(False)
        Me.mailadvancedlogogb.PerformLayout()
        Me.mailadvanceddrgb.ResumeLayout(False)
        Me.mailadvanceddrgb.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.authgb.ResumeLayout(False)
        Me.authgb.PerformLayout()
        Me.email_infogb.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents mailadvancedlogogb As System.Windows.Forms.GroupBox
    Friend WithEvents logoimage As System.Windows.Forms.TextBox
    Friend WithEvents mailadvanceddrgb As System.Windows.Forms.GroupBox
    Friend WithEvents sqemail As System.Windows.Forms.TextBox
    Friend WithEvents soemail As System.Windows.Forms.TextBox
    Friend WithEvents siemail As System.Windows.Forms.TextBox
    Friend WithEvents poemail As System.Windows.Forms.TextBox
    Friend WithEvents maillogoadvancedapply As System.Windows.Forms.Button
    Friend WithEvents maillogoadvancedclose As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents plsconfirm As System.Windows.Forms.TextBox
    Friend WithEvents postb As System.Windows.Forms.TextBox
    Friend WithEvents authgb As System.Windows.Forms.GroupBox
    Friend WithEvents mailserverauthun As System.Windows.Forms.TextBox
    Friend WithEvents authpwd As System.Windows.Forms.TextBox
    Friend WithEvents authun As System.Windows.Forms.TextBox
    Friend WithEvents maildefemailadvancedclose As System.Windows.Forms.Button
    Friend WithEvents maildefreplyadvancedapply As System.Windows.Forms.Button
    Friend WithEvents mailadvancedclose As System.Windows.Forms.Button
    Friend WithEvents mailadvancedapply As System.Windows.Forms.Button
    Friend WithEvents securitycombo As System.Windows.Forms.ComboBox
    Friend WithEvents mailserverauthddtb As System.Windows.Forms.TextBox
    Friend WithEvents mailserverauthpw As System.Windows.Forms.TextBox
    Friend WithEvents sotb As System.Windows.Forms.TextBox
    Friend WithEvents sitb As System.Windows.Forms.TextBox
    Friend WithEvents sqtb As System.Windows.Forms.TextBox
    Friend WithEvents testlogo As System.Windows.Forms.Button
    Friend WithEvents email_infogb As System.Windows.Forms.GroupBox
    Friend WithEvents email_info_text As System.Windows.Forms.Label
End Class
