Partial Public Class EventsHandlingForm

    '''<summary>
    '''    Disposes of the form.
    '''    Releases the resources held by the form's components.
    '''</summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents goButton As System.Windows.Forms.Button
    Friend WithEvents exitButton As System.Windows.Forms.Button
    Friend WithEvents statusBar As System.Windows.Forms.StatusBar
    Friend WithEvents progressBar As System.Windows.Forms.ProgressBar
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.goButton = New System.Windows.Forms.Button
        Me.exitButton = New System.Windows.Forms.Button
        Me.statusBar = New System.Windows.Forms.StatusBar
        Me.progressBar = New System.Windows.Forms.ProgressBar
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Location = New System.Drawing.Point(7, 7)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(173, 69)
        Me.TextBox1.TabIndex = 0
        Me.TextBox1.TabStop = False
        Me.TextBox1.Text = "Click Go to" & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & " 1. Open image file D" & _
            "emo.tif" & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & " 2. Read it" & Microsoft.VisualBasic.ChrW(13) & Microsoft.VisualBasic.ChrW(10) & " 3. Export" & _
            " results to Demo.rtf"
        '
        'goButton
        '
        Me.goButton.Location = New System.Drawing.Point(227, 7)
        Me.goButton.Name = "goButton"
        Me.goButton.Size = New System.Drawing.Size(80, 28)
        Me.goButton.TabIndex = 1
        Me.goButton.Text = "Go"
        '
        'exitButton
        '
        Me.exitButton.Location = New System.Drawing.Point(227, 49)
        Me.exitButton.Name = "exitButton"
        Me.exitButton.Size = New System.Drawing.Size(80, 27)
        Me.exitButton.TabIndex = 2
        Me.exitButton.Text = "Exit"
        '
        'statusBar
        '
        Me.statusBar.Location = New System.Drawing.Point(0, 123)
        Me.statusBar.Name = "statusBar"
        Me.statusBar.Size = New System.Drawing.Size(319, 21)
        Me.statusBar.TabIndex = 3
        '
        'progressBar
        '
        Me.progressBar.Location = New System.Drawing.Point(7, 97)
        Me.progressBar.Name = "progressBar"
        Me.progressBar.Size = New System.Drawing.Size(300, 21)
        Me.progressBar.TabIndex = 4
        '
        'EventsHandlingForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(319, 144)
        Me.Controls.Add(Me.progressBar)
        Me.Controls.Add(Me.statusBar)
        Me.Controls.Add(Me.exitButton)
        Me.Controls.Add(Me.goButton)
        Me.Controls.Add(Me.TextBox1)
        Me.Name = "EventsHandlingForm"
        Me.Text = "EventsHandling"
        Me.ResumeLayout(False)

    End Sub

End Class
