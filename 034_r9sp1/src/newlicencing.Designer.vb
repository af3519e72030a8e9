<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class newlicencing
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(newlicencing))
        Me.nextbutton = New System.Windows.Forms.Button
        Me.ToolStripToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.closebutton = New System.Windows.Forms.Button
        Me.licencingapplybutton = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.newlicencebrowse = New System.Windows.Forms.Button
        Me.licencelocation = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.StatusStrip1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'nextbutton
        '
        Me.nextbutton.Location = New System.Drawing.Point(396, 288)
        Me.nextbutton.Name = "nextbutton"
        Me.nextbutton.Size = New System.Drawing.Size(75, 23)
        Me.nextbutton.TabIndex = 29
        Me.nextbutton.Text = "Next >"
        Me.nextbutton.UseVisualStyleBackColor = True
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
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripToolStripProgressBar1, Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 322)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 11, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(563, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 34
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'closebutton
        '
        Me.closebutton.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.closebutton.Location = New System.Drawing.Point(477, 288)
        Me.closebutton.Name = "closebutton"
        Me.closebutton.Size = New System.Drawing.Size(75, 23)
        Me.closebutton.TabIndex = 31
        Me.closebutton.Text = "Close"
        Me.closebutton.UseVisualStyleBackColor = True
        '
        'licencingapplybutton
        '
        Me.licencingapplybutton.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.licencingapplybutton.Location = New System.Drawing.Point(315, 288)
        Me.licencingapplybutton.Name = "licencingapplybutton"
        Me.licencingapplybutton.Size = New System.Drawing.Size(75, 23)
        Me.licencingapplybutton.TabIndex = 28
        Me.licencingapplybutton.Text = "Apply"
        Me.licencingapplybutton.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.newlicencebrowse)
        Me.GroupBox2.Controls.Add(Me.licencelocation)
        Me.GroupBox2.Location = New System.Drawing.Point(11, 219)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(540, 63)
        Me.GroupBox2.TabIndex = 33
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
        'Label1
        '
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(20, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(500, 49)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "After receiving your license files, uncompress them. Browse to the location and c" & _
            "lick Apply. Ensure the expected licences display in the Window Label above and wh" & _
            "en satisfied, click Next >"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 137)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(540, 76)
        Me.GroupBox1.TabIndex = 32
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Information"
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.PictureBox1.Location = New System.Drawing.Point(11, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(540, 119)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 30
        Me.PictureBox1.TabStop = False
        '
        'newlicencing
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(563, 344)
        Me.Controls.Add(Me.nextbutton)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.closebutton)
        Me.Controls.Add(Me.licencingapplybutton)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "newlicencing"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents nextbutton As System.Windows.Forms.Button
    Friend WithEvents ToolStripToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents closebutton As System.Windows.Forms.Button
    Friend WithEvents licencingapplybutton As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents newlicencebrowse As System.Windows.Forms.Button
    Friend WithEvents licencelocation As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
