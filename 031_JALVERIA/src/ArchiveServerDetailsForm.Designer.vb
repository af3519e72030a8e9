<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ArchiveServerDetailsForm
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.UltraLabel1 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel2 = New Infragistics.Win.Misc.UltraLabel
        Me.ServerNameText = New System.Windows.Forms.TextBox
        Me.ServerPortNumber = New System.Windows.Forms.NumericUpDown
        Me.OkUltraButton = New Infragistics.Win.Misc.UltraButton
        Me.CancelUltraButton = New Infragistics.Win.Misc.UltraButton
        CType(Me.ServerPortNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UltraLabel1
        '
        Me.UltraLabel1.Location = New System.Drawing.Point(12, 17)
        Me.UltraLabel1.Name = "UltraLabel1"
        Me.UltraLabel1.Size = New System.Drawing.Size(100, 21)
        Me.UltraLabel1.Text = "Server name"
        '
        'UltraLabel2
        '
        Me.UltraLabel2.Location = New System.Drawing.Point(12, 50)
        Me.UltraLabel2.Name = "UltraLabel2"
        Me.UltraLabel2.Size = New System.Drawing.Size(100, 21)
        Me.UltraLabel2.Text = "Port"
        '
        'ServerNameText
        '
        Me.ServerNameText.Location = New System.Drawing.Point(118, 14)
        Me.ServerNameText.Name = "ServerNameText"
        Me.ServerNameText.Size = New System.Drawing.Size(183, 20)
        Me.ServerNameText.TabIndex = 0
        '
        'ServerPortNumber
        '
        Me.ServerPortNumber.Location = New System.Drawing.Point(118, 47)
        Me.ServerPortNumber.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.ServerPortNumber.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.ServerPortNumber.Name = "ServerPortNumber"
        Me.ServerPortNumber.Size = New System.Drawing.Size(80, 20)
        Me.ServerPortNumber.TabIndex = 1
        Me.ServerPortNumber.Value = New Decimal(New Integer() {31417, 0, 0, 0})
        '
        'OkUltraButton
        '
        Me.OkUltraButton.Location = New System.Drawing.Point(153, 84)
        Me.OkUltraButton.Name = "OkUltraButton"
        Me.OkUltraButton.Size = New System.Drawing.Size(67, 23)
        Me.OkUltraButton.TabIndex = 2
        Me.OkUltraButton.Text = "Ok"
        '
        'CancelUltraButton
        '
        Me.CancelUltraButton.Location = New System.Drawing.Point(234, 84)
        Me.CancelUltraButton.Name = "CancelUltraButton"
        Me.CancelUltraButton.Size = New System.Drawing.Size(67, 23)
        Me.CancelUltraButton.TabIndex = 3
        Me.CancelUltraButton.Text = "Cancel"
        '
        'ArchiveServerDetailsForm
        '
        Me.AcceptButton = Me.OkUltraButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelUltraButton
        Me.ClientSize = New System.Drawing.Size(315, 119)
        Me.Controls.Add(Me.UltraLabel1)
        Me.Controls.Add(Me.UltraLabel2)
        Me.Controls.Add(Me.ServerNameText)
        Me.Controls.Add(Me.ServerPortNumber)
        Me.Controls.Add(Me.OkUltraButton)
        Me.Controls.Add(Me.CancelUltraButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ArchiveServerDetailsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DbArchive server"
        CType(Me.ServerPortNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UltraLabel1 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel2 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ServerNameText As System.Windows.Forms.TextBox
    Friend WithEvents ServerPortNumber As System.Windows.Forms.NumericUpDown
    Friend WithEvents OkUltraButton As Infragistics.Win.Misc.UltraButton
    Friend WithEvents CancelUltraButton As Infragistics.Win.Misc.UltraButton
End Class
