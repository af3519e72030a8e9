<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ocr_sql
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ocr_sql))
        Me.sqlgb = New System.Windows.Forms.GroupBox()
        Me.testbutton = New System.Windows.Forms.Button()
        Me.ocr_sql_database = New System.Windows.Forms.TextBox()
        Me.sqledmdbnametb = New System.Windows.Forms.TextBox()
        Me.sql_auth_type = New System.Windows.Forms.ComboBox()
        Me.createsql_dbbutton = New System.Windows.Forms.Button()
        Me.sql_sql_user = New System.Windows.Forms.TextBox()
        Me.sql_sql_pass = New System.Windows.Forms.TextBox()
        Me.sql_instance_name = New System.Windows.Forms.ComboBox()
        Me.sqlsqlpwdtb = New System.Windows.Forms.TextBox()
        Me.sqlservercheck = New System.Windows.Forms.Button()
        Me.sqlsqluntb = New System.Windows.Forms.TextBox()
        Me.sqlservernametb = New System.Windows.Forms.TextBox()
        Me.authtypetb = New System.Windows.Forms.TextBox()
        Me.inerror = New System.Windows.Forms.TextBox()
        Me.sqlfinished = New System.Windows.Forms.TextBox()
        Me.working = New System.Windows.Forms.TextBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.next_button = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.sqlgb.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'sqlgb
        '
        Me.sqlgb.Controls.Add(Me.testbutton)
        Me.sqlgb.Controls.Add(Me.ocr_sql_database)
        Me.sqlgb.Controls.Add(Me.sqledmdbnametb)
        Me.sqlgb.Controls.Add(Me.sql_auth_type)
        Me.sqlgb.Controls.Add(Me.createsql_dbbutton)
        Me.sqlgb.Controls.Add(Me.sql_sql_user)
        Me.sqlgb.Controls.Add(Me.sql_sql_pass)
        Me.sqlgb.Controls.Add(Me.sql_instance_name)
        Me.sqlgb.Controls.Add(Me.sqlsqlpwdtb)
        Me.sqlgb.Controls.Add(Me.sqlservercheck)
        Me.sqlgb.Controls.Add(Me.sqlsqluntb)
        Me.sqlgb.Controls.Add(Me.sqlservernametb)
        Me.sqlgb.Controls.Add(Me.authtypetb)
        Me.sqlgb.Location = New System.Drawing.Point(12, 137)
        Me.sqlgb.Name = "sqlgb"
        Me.sqlgb.Size = New System.Drawing.Size(540, 187)
        Me.sqlgb.TabIndex = 24
        Me.sqlgb.TabStop = False
        Me.sqlgb.Text = "SQL Setup"
        '
        'testbutton
        '
        Me.testbutton.Location = New System.Drawing.Point(384, 125)
        Me.testbutton.Name = "testbutton"
        Me.testbutton.Size = New System.Drawing.Size(75, 23)
        Me.testbutton.TabIndex = 85
        Me.testbutton.Text = "Test"
        Me.testbutton.UseVisualStyleBackColor = True
        '
        'ocr_sql_database
        '
        Me.ocr_sql_database.Location = New System.Drawing.Point(190, 125)
        Me.ocr_sql_database.Name = "ocr_sql_database"
        Me.ocr_sql_database.Size = New System.Drawing.Size(188, 20)
        Me.ocr_sql_database.TabIndex = 6
        '
        'sqledmdbnametb
        '
        Me.sqledmdbnametb.BackColor = System.Drawing.Color.WhiteSmoke
        Me.sqledmdbnametb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sqledmdbnametb.Location = New System.Drawing.Point(19, 128)
        Me.sqledmdbnametb.Name = "sqledmdbnametb"
        Me.sqledmdbnametb.Size = New System.Drawing.Size(165, 13)
        Me.sqledmdbnametb.TabIndex = 84
        Me.sqledmdbnametb.TabStop = False
        Me.sqledmdbnametb.Text = "OCR Database Name:"
        Me.sqledmdbnametb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'sql_auth_type
        '
        Me.sql_auth_type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.sql_auth_type.FormattingEnabled = True
        Me.sql_auth_type.Location = New System.Drawing.Point(190, 46)
        Me.sql_auth_type.Name = "sql_auth_type"
        Me.sql_auth_type.Size = New System.Drawing.Size(188, 21)
        Me.sql_auth_type.TabIndex = 3
        '
        'createsql_dbbutton
        '
        Me.createsql_dbbutton.Enabled = False
        Me.createsql_dbbutton.Location = New System.Drawing.Point(190, 151)
        Me.createsql_dbbutton.Name = "createsql_dbbutton"
        Me.createsql_dbbutton.Size = New System.Drawing.Size(188, 23)
        Me.createsql_dbbutton.TabIndex = 7
        Me.createsql_dbbutton.Text = "Create SQL Database"
        Me.createsql_dbbutton.UseVisualStyleBackColor = True
        '
        'sql_sql_user
        '
        Me.sql_sql_user.Location = New System.Drawing.Point(190, 73)
        Me.sql_sql_user.Name = "sql_sql_user"
        Me.sql_sql_user.Size = New System.Drawing.Size(188, 20)
        Me.sql_sql_user.TabIndex = 4
        '
        'sql_sql_pass
        '
        Me.sql_sql_pass.Location = New System.Drawing.Point(190, 99)
        Me.sql_sql_pass.Name = "sql_sql_pass"
        Me.sql_sql_pass.Size = New System.Drawing.Size(188, 20)
        Me.sql_sql_pass.TabIndex = 5
        '
        'sql_instance_name
        '
        Me.sql_instance_name.FormattingEnabled = True
        Me.sql_instance_name.Location = New System.Drawing.Point(190, 19)
        Me.sql_instance_name.Name = "sql_instance_name"
        Me.sql_instance_name.Size = New System.Drawing.Size(188, 21)
        Me.sql_instance_name.TabIndex = 1
        '
        'sqlsqlpwdtb
        '
        Me.sqlsqlpwdtb.BackColor = System.Drawing.Color.WhiteSmoke
        Me.sqlsqlpwdtb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sqlsqlpwdtb.Location = New System.Drawing.Point(19, 102)
        Me.sqlsqlpwdtb.Name = "sqlsqlpwdtb"
        Me.sqlsqlpwdtb.Size = New System.Drawing.Size(165, 13)
        Me.sqlsqlpwdtb.TabIndex = 27
        Me.sqlsqlpwdtb.TabStop = False
        Me.sqlsqlpwdtb.Text = "SQL Password:"
        Me.sqlsqlpwdtb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'sqlservercheck
        '
        Me.sqlservercheck.Location = New System.Drawing.Point(384, 19)
        Me.sqlservercheck.Name = "sqlservercheck"
        Me.sqlservercheck.Size = New System.Drawing.Size(75, 23)
        Me.sqlservercheck.TabIndex = 2
        Me.sqlservercheck.Text = "List"
        Me.sqlservercheck.UseVisualStyleBackColor = True
        '
        'sqlsqluntb
        '
        Me.sqlsqluntb.BackColor = System.Drawing.Color.WhiteSmoke
        Me.sqlsqluntb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sqlsqluntb.Location = New System.Drawing.Point(19, 76)
        Me.sqlsqluntb.Name = "sqlsqluntb"
        Me.sqlsqluntb.Size = New System.Drawing.Size(165, 13)
        Me.sqlsqluntb.TabIndex = 26
        Me.sqlsqluntb.TabStop = False
        Me.sqlsqluntb.Text = "SQL Username:"
        Me.sqlsqluntb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'sqlservernametb
        '
        Me.sqlservernametb.BackColor = System.Drawing.Color.WhiteSmoke
        Me.sqlservernametb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sqlservernametb.Location = New System.Drawing.Point(19, 22)
        Me.sqlservernametb.Name = "sqlservernametb"
        Me.sqlservernametb.Size = New System.Drawing.Size(165, 13)
        Me.sqlservernametb.TabIndex = 24
        Me.sqlservernametb.TabStop = False
        Me.sqlservernametb.Text = "SQL Server Name:"
        Me.sqlservernametb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'authtypetb
        '
        Me.authtypetb.BackColor = System.Drawing.Color.WhiteSmoke
        Me.authtypetb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.authtypetb.Location = New System.Drawing.Point(19, 49)
        Me.authtypetb.Name = "authtypetb"
        Me.authtypetb.Size = New System.Drawing.Size(165, 13)
        Me.authtypetb.TabIndex = 25
        Me.authtypetb.TabStop = False
        Me.authtypetb.Text = "Authentication Type:"
        Me.authtypetb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'inerror
        '
        Me.inerror.Location = New System.Drawing.Point(183, 332)
        Me.inerror.Name = "inerror"
        Me.inerror.Size = New System.Drawing.Size(55, 20)
        Me.inerror.TabIndex = 29
        Me.inerror.Visible = False
        '
        'sqlfinished
        '
        Me.sqlfinished.Location = New System.Drawing.Point(130, 332)
        Me.sqlfinished.Name = "sqlfinished"
        Me.sqlfinished.Size = New System.Drawing.Size(47, 20)
        Me.sqlfinished.TabIndex = 28
        Me.sqlfinished.Visible = False
        '
        'working
        '
        Me.working.Location = New System.Drawing.Point(71, 332)
        Me.working.Name = "working"
        Me.working.Size = New System.Drawing.Size(53, 20)
        Me.working.TabIndex = 27
        Me.working.Visible = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripToolStripProgressBar1, Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 363)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 11, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(563, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 27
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
        'next_button
        '
        Me.next_button.Enabled = False
        Me.next_button.Location = New System.Drawing.Point(476, 330)
        Me.next_button.Name = "next_button"
        Me.next_button.Size = New System.Drawing.Size(75, 23)
        Me.next_button.TabIndex = 25
        Me.next_button.Text = "Next >"
        Me.next_button.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(540, 119)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 30
        Me.PictureBox1.TabStop = False
        '
        'ocr_sql
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(563, 385)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.inerror)
        Me.Controls.Add(Me.sqlgb)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.sqlfinished)
        Me.Controls.Add(Me.next_button)
        Me.Controls.Add(Me.working)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "ocr_sql"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.sqlgb.ResumeLayout(False)
        Me.sqlgb.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents sqlgb As System.Windows.Forms.GroupBox
    Friend WithEvents inerror As System.Windows.Forms.TextBox
    Friend WithEvents ocr_sql_database As System.Windows.Forms.TextBox
    Friend WithEvents sqlfinished As System.Windows.Forms.TextBox
    Friend WithEvents sqledmdbnametb As System.Windows.Forms.TextBox
    Friend WithEvents working As System.Windows.Forms.TextBox
    Friend WithEvents sql_auth_type As System.Windows.Forms.ComboBox
    Friend WithEvents createsql_dbbutton As System.Windows.Forms.Button
    Friend WithEvents sql_sql_user As System.Windows.Forms.TextBox
    Friend WithEvents sql_sql_pass As System.Windows.Forms.TextBox
    Friend WithEvents sql_instance_name As System.Windows.Forms.ComboBox
    Friend WithEvents sqlsqlpwdtb As System.Windows.Forms.TextBox
    Friend WithEvents sqlservercheck As System.Windows.Forms.Button
    Friend WithEvents sqlsqluntb As System.Windows.Forms.TextBox
    Friend WithEvents sqlservernametb As System.Windows.Forms.TextBox
    Friend WithEvents authtypetb As System.Windows.Forms.TextBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents next_button As System.Windows.Forms.Button
    Friend WithEvents testbutton As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
