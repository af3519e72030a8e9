Namespace CustomLanguage
Partial Friend Class CustomLanguageForm
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Go As System.Windows.Forms.Button
	Public WithEvents Description As System.Windows.Forms.Label
	Friend WithEvents Status As System.Windows.Forms.StatusBar
	Friend WithEvents groupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents labelAllWords As System.Windows.Forms.Label
	Friend WithEvents labelDictionaryWords As System.Windows.Forms.Label
	Friend WithEvents CloseButton As System.Windows.Forms.Button

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Go = New System.Windows.Forms.Button
		Me.Description = New System.Windows.Forms.Label
		Me.Status = New System.Windows.Forms.StatusBar
		Me.CloseButton = New System.Windows.Forms.Button
		Me.groupBox1 = New System.Windows.Forms.GroupBox
		Me.labelAllWords = New System.Windows.Forms.Label
		Me.labelDictionaryWords = New System.Windows.Forms.Label
		Me.groupBox1.SuspendLayout()
		Me.SuspendLayout()
		Me.Go.BackColor = System.Drawing.SystemColors.Control
		Me.Go.Cursor = System.Windows.Forms.Cursors.Default
		Me.Go.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Go.Location = New System.Drawing.Point(184, 9)
		Me.Go.Name = "Go"
		Me.Go.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Go.Size = New System.Drawing.Size(93, 27)
		Me.Go.TabIndex = 0
		Me.Go.Text = "Go"
		Me.Description.BackColor = System.Drawing.SystemColors.Control
		Me.Description.Cursor = System.Windows.Forms.Cursors.Default
		Me.Description.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Description.Location = New System.Drawing.Point(8, 9)
		Me.Description.Name = "Description"
		Me.Description.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Description.Size = New System.Drawing.Size(160, 55)
		Me.Description.TabIndex = 2
		Me.Description.Text = "Click Go to" & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & "1. Open image file Demo.tif" & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & "2. Read it" & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & "3. Calculate statistics"
		Me.Status.Location = New System.Drawing.Point(0, 143)
		Me.Status.Name = "Status"
		Me.Status.Size = New System.Drawing.Size(288, 22)
		Me.Status.TabIndex = 3
		Me.CloseButton.Location = New System.Drawing.Point(184, 42)
		Me.CloseButton.Name = "CloseButton"
		Me.CloseButton.Size = New System.Drawing.Size(93, 27)
		Me.CloseButton.TabIndex = 4
		Me.CloseButton.Text = "Exit"
		Me.groupBox1.Controls.Add(Me.labelAllWords)
		Me.groupBox1.Controls.Add(Me.labelDictionaryWords)
		Me.groupBox1.Location = New System.Drawing.Point(8, 80)
		Me.groupBox1.Name = "groupBox1"
		Me.groupBox1.Size = New System.Drawing.Size(272, 64)
		Me.groupBox1.TabIndex = 17
		Me.groupBox1.TabStop = False
		Me.groupBox1.Text = "Results:"
		Me.labelAllWords.Location = New System.Drawing.Point(8, 16)
		Me.labelAllWords.Name = "labelAllWords"
		Me.labelAllWords.Size = New System.Drawing.Size(256, 23)
		Me.labelAllWords.TabIndex = 0
		Me.labelAllWords.Text = "All words"
		Me.labelDictionaryWords.Location = New System.Drawing.Point(8, 40)
		Me.labelDictionaryWords.Name = "labelDictionaryWords"
		Me.labelDictionaryWords.Size = New System.Drawing.Size(256, 16)
		Me.labelDictionaryWords.TabIndex = 15
		Me.labelDictionaryWords.Text = "Dictionary words"
		Me.AcceptButton = Me.Go
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(288, 165)
		Me.Controls.Add(Me.groupBox1)
		Me.Controls.Add(Me.CloseButton)
		Me.Controls.Add(Me.Status)
		Me.Controls.Add(Me.Go)
		Me.Controls.Add(Me.Description)
		Me.Location = New System.Drawing.Point(5, 25)
		Me.Name = "CustomLanguageForm"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "CustomLanguage"
		Me.groupBox1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region

End Class
End Namespace
