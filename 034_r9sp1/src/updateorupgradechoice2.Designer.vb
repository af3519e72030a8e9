<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class updateorupgradechoice2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(updateorupgradechoice2))
        Me.infogb = New System.Windows.Forms.GroupBox
        Me.infotext = New System.Windows.Forms.Label
        Me.closebutton = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.nextbutton = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.upgraderb = New System.Windows.Forms.RadioButton
        Me.updaterb = New System.Windows.Forms.RadioButton
        Me.addlicsradiobutton = New System.Windows.Forms.RadioButton
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.infogb.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'infogb
        '
        Me.infogb.Controls.Add(Me.infotext)
        Me.infogb.Location = New System.Drawing.Point(12, 137)
        Me.infogb.Name = "infogb"
        Me.infogb.Size = New System.Drawing.Size(540, 68)
        Me.infogb.TabIndex = 44
        Me.infogb.TabStop = False
        Me.infogb.Text = "Information"
        '
        'infotext
        '
        Me.infotext.Location = New System.Drawing.Point(25, 25)
        Me.infotext.Name = "infotext"
        Me.infotext.Size = New System.Drawing.Size(496, 39)
        Me.infotext.TabIndex = 0
        Me.infotext.Text = "An existing Server Installation has been detected. Please make your selection fro" & _
            "m the options below. When satisfied, click Next > to continue."
        '
        'closebutton
        '
        Me.closebutton.Location = New System.Drawing.Point(477, 373)
        Me.closebutton.Name = "closebutton"
        Me.closebutton.Size = New System.Drawing.Size(75, 23)
        Me.closebutton.TabIndex = 5
        Me.closebutton.Text = "Close"
        Me.closebutton.UseVisualStyleBackColor = True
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
        Me.PictureBox1.TabIndex = 40
        Me.PictureBox1.TabStop = False
        '
        'nextbutton
        '
        Me.nextbutton.Location = New System.Drawing.Point(396, 373)
        Me.nextbutton.Name = "nextbutton"
        Me.nextbutton.Size = New System.Drawing.Size(75, 23)
        Me.nextbutton.TabIndex = 4
        Me.nextbutton.Text = "Next >"
        Me.nextbutton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PictureBox4)
        Me.GroupBox1.Controls.Add(Me.PictureBox3)
        Me.GroupBox1.Controls.Add(Me.PictureBox2)
        Me.GroupBox1.Controls.Add(Me.upgraderb)
        Me.GroupBox1.Controls.Add(Me.updaterb)
        Me.GroupBox1.Controls.Add(Me.addlicsradiobutton)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 211)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(540, 156)
        Me.GroupBox1.TabIndex = 45
        Me.GroupBox1.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(28, 99)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(37, 34)
        Me.PictureBox4.TabIndex = 5
        Me.PictureBox4.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(27, 19)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(38, 38)
        Me.PictureBox3.TabIndex = 4
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(28, 59)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(37, 34)
        Me.PictureBox2.TabIndex = 3
        Me.PictureBox2.TabStop = False
        '
        'upgraderb
        '
        Me.upgraderb.AutoSize = True
        Me.upgraderb.Location = New System.Drawing.Point(81, 108)
        Me.upgraderb.Name = "upgraderb"
        Me.upgraderb.Size = New System.Drawing.Size(264, 17)
        Me.upgraderb.TabIndex = 3
        Me.upgraderb.TabStop = True
        Me.upgraderb.Text = "Upgrade your system to add additional functionality"
        Me.upgraderb.UseVisualStyleBackColor = True
        '
        'updaterb
        '
        Me.updaterb.AutoSize = True
        Me.updaterb.Location = New System.Drawing.Point(81, 68)
        Me.updaterb.Name = "updaterb"
        Me.updaterb.Size = New System.Drawing.Size(118, 17)
        Me.updaterb.TabIndex = 2
        Me.updaterb.TabStop = True
        Me.updaterb.Text = "Update your system"
        Me.updaterb.UseVisualStyleBackColor = True
        '
        'addlicsradiobutton
        '
        Me.addlicsradiobutton.AutoSize = True
        Me.addlicsradiobutton.Location = New System.Drawing.Point(81, 28)
        Me.addlicsradiobutton.Name = "addlicsradiobutton"
        Me.addlicsradiobutton.Size = New System.Drawing.Size(125, 17)
        Me.addlicsradiobutton.TabIndex = 1
        Me.addlicsradiobutton.TabStop = True
        Me.addlicsradiobutton.Text = "Update your licences"
        Me.addlicsradiobutton.UseVisualStyleBackColor = True
        '
        'updateorupgradechoice2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(564, 408)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.infogb)
        Me.Controls.Add(Me.closebutton)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.nextbutton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "updateorupgradechoice2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.infogb.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents infogb As System.Windows.Forms.GroupBox
    Friend WithEvents infotext As System.Windows.Forms.Label
    Friend WithEvents closebutton As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents nextbutton As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents upgraderb As System.Windows.Forms.RadioButton
    Friend WithEvents updaterb As System.Windows.Forms.RadioButton
    Friend WithEvents addlicsradiobutton As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
