<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class about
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.titlelabel = New System.Windows.Forms.Label
        Me.versionlabel = New System.Windows.Forms.Label
        Me.copyrightlabel = New System.Windows.Forms.Label
        Me.okbutton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'titlelabel
        '
        Me.titlelabel.AutoSize = True
        Me.titlelabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.titlelabel.Location = New System.Drawing.Point(12, 12)
        Me.titlelabel.Name = "titlelabel"
        Me.titlelabel.TabIndex = 0
        '
        'versionlabel
        '
        Me.versionlabel.AutoSize = True
        Me.versionlabel.Location = New System.Drawing.Point(12, 40)
        Me.versionlabel.Name = "versionlabel"
        Me.versionlabel.TabIndex = 1
        '
        'copyrightlabel
        '
        Me.copyrightlabel.AutoSize = True
        Me.copyrightlabel.Location = New System.Drawing.Point(12, 62)
        Me.copyrightlabel.Name = "copyrightlabel"
        Me.copyrightlabel.TabIndex = 2
        '
        'okbutton
        '
        Me.okbutton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.okbutton.Location = New System.Drawing.Point(247, 92)
        Me.okbutton.Name = "okbutton"
        Me.okbutton.Size = New System.Drawing.Size(75, 23)
        Me.okbutton.TabIndex = 3
        Me.okbutton.Text = "OK"
        '
        'about
        '
        Me.AcceptButton = Me.okbutton
        Me.CancelButton = Me.okbutton
        Me.ClientSize = New System.Drawing.Size(334, 127)
        Me.Controls.Add(Me.titlelabel)
        Me.Controls.Add(Me.versionlabel)
        Me.Controls.Add(Me.copyrightlabel)
        Me.Controls.Add(Me.okbutton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "about"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents titlelabel As System.Windows.Forms.Label
    Friend WithEvents versionlabel As System.Windows.Forms.Label
    Friend WithEvents copyrightlabel As System.Windows.Forms.Label
    Friend WithEvents okbutton As System.Windows.Forms.Button
End Class
