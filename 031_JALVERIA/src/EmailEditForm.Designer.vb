<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EmailEditForm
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Table = New System.Windows.Forms.Label
        Me.Field = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.EmailMapping = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.OK = New Infragistics.Win.Misc.UltraButton
        Me.UltraButton2 = New Infragistics.Win.Misc.UltraButton
        CType(Me.EmailMapping, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(19, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 28)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Table Name"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(19, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 29)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Field Name"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Table
        '
        Me.Table.AutoSize = True
        Me.Table.Location = New System.Drawing.Point(131, 19)
        Me.Table.Name = "Table"
        Me.Table.Size = New System.Drawing.Size(67, 13)
        Me.Table.TabIndex = 2
        Me.Table.Text = "Current table"
        '
        'Field
        '
        Me.Field.AutoSize = True
        Me.Field.Location = New System.Drawing.Point(131, 47)
        Me.Field.Name = "Field"
        Me.Field.Size = New System.Drawing.Size(63, 13)
        Me.Field.TabIndex = 3
        Me.Field.Text = "Current field"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(19, 65)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(99, 35)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Email Mapping"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'EmailMapping
        '
        Me.EmailMapping.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.EmailMapping.Location = New System.Drawing.Point(134, 72)
        Me.EmailMapping.Name = "EmailMapping"
        Me.EmailMapping.Size = New System.Drawing.Size(184, 21)
        Me.EmailMapping.TabIndex = 6
        '
        'OK
        '
        Me.OK.Location = New System.Drawing.Point(162, 108)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(75, 23)
        Me.OK.TabIndex = 7
        Me.OK.Text = "Ok"
        '
        'UltraButton2
        '
        Me.UltraButton2.Location = New System.Drawing.Point(243, 108)
        Me.UltraButton2.Name = "UltraButton2"
        Me.UltraButton2.Size = New System.Drawing.Size(75, 23)
        Me.UltraButton2.TabIndex = 8
        Me.UltraButton2.Text = "Cancel"
        '
        'EmailEditForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(346, 153)
        Me.Controls.Add(Me.UltraButton2)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.EmailMapping)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Field)
        Me.Controls.Add(Me.Table)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EmailEditForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit Mapping"
        CType(Me.EmailMapping, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Table As System.Windows.Forms.Label
    Friend WithEvents Field As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents EmailMapping As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents OK As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UltraButton2 As Infragistics.Win.Misc.UltraButton
End Class
