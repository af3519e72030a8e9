Partial Public Class VisualComponentsForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents openButton As System.Windows.Forms.Button
    Friend WithEvents validateButton As System.Windows.Forms.Button
    Friend WithEvents exportButton As System.Windows.Forms.Button
    Friend WithEvents closeButton As System.Windows.Forms.Button
    Friend WithEvents openFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents saveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents recognizeButton As System.Windows.Forms.Button
    Friend WithEvents documentViewer As AxFineReaderVisualComponents.AxDocumentViewer
    Friend WithEvents imageViewer As AxFineReaderVisualComponents.AxImageViewer
    Friend WithEvents textEditor As AxFineReaderVisualComponents.AxTextEditor
    Friend WithEvents zoomViewer As AxFineReaderVisualComponents.AxZoomViewer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VisualComponentsForm))
        Me.openButton = New System.Windows.Forms.Button
        Me.validateButton = New System.Windows.Forms.Button
        Me.exportButton = New System.Windows.Forms.Button
        Me.closeButton = New System.Windows.Forms.Button
        Me.openFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.saveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.recognizeButton = New System.Windows.Forms.Button
        Me.documentViewer = New AxFineReaderVisualComponents.AxDocumentViewer
        Me.imageViewer = New AxFineReaderVisualComponents.AxImageViewer
        Me.textEditor = New AxFineReaderVisualComponents.AxTextEditor
        Me.zoomViewer = New AxFineReaderVisualComponents.AxZoomViewer
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer
        CType(Me.documentViewer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imageViewer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.textEditor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.zoomViewer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.SuspendLayout()
        '
        'openButton
        '
        Me.openButton.Location = New System.Drawing.Point(12, 12)
        Me.openButton.Name = "openButton"
        Me.openButton.Size = New System.Drawing.Size(104, 32)
        Me.openButton.TabIndex = 4
        Me.openButton.Text = "Open"
        '
        'validateButton
        '
        Me.validateButton.Enabled = False
        Me.validateButton.Location = New System.Drawing.Point(232, 12)
        Me.validateButton.Name = "validateButton"
        Me.validateButton.Size = New System.Drawing.Size(104, 32)
        Me.validateButton.TabIndex = 5
        Me.validateButton.Text = "Validate"
        '
        'exportButton
        '
        Me.exportButton.Enabled = False
        Me.exportButton.Location = New System.Drawing.Point(342, 12)
        Me.exportButton.Name = "exportButton"
        Me.exportButton.Size = New System.Drawing.Size(104, 32)
        Me.exportButton.TabIndex = 6
        Me.exportButton.Text = "Export"
        '
        'closeButton
        '
        Me.closeButton.Location = New System.Drawing.Point(452, 12)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.Size = New System.Drawing.Size(104, 32)
        Me.closeButton.TabIndex = 7
        Me.closeButton.Text = "Close"
        '
        'recognizeButton
        '
        Me.recognizeButton.Enabled = False
        Me.recognizeButton.Location = New System.Drawing.Point(122, 12)
        Me.recognizeButton.Name = "recognizeButton"
        Me.recognizeButton.Size = New System.Drawing.Size(104, 32)
        Me.recognizeButton.TabIndex = 8
        Me.recognizeButton.Text = "Recognize"
        '
        'documentViewer
        '
        Me.documentViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.documentViewer.Enabled = True
        Me.documentViewer.Location = New System.Drawing.Point(0, 0)
        Me.documentViewer.Name = "documentViewer"
        Me.documentViewer.OcxState = CType(resources.GetObject("documentViewer.OcxState"), System.Windows.Forms.AxHost.State)
        Me.documentViewer.Size = New System.Drawing.Size(169, 713)
        Me.documentViewer.TabIndex = 11
        '
        'imageViewer
        '
        Me.imageViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.imageViewer.Enabled = True
        Me.imageViewer.Location = New System.Drawing.Point(0, 0)
        Me.imageViewer.Name = "imageViewer"
        Me.imageViewer.OcxState = CType(resources.GetObject("imageViewer.OcxState"), System.Windows.Forms.AxHost.State)
        Me.imageViewer.Size = New System.Drawing.Size(514, 524)
        Me.imageViewer.TabIndex = 12
        '
        'textEditor
        '
        Me.textEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.textEditor.Enabled = True
        Me.textEditor.Location = New System.Drawing.Point(0, 0)
        Me.textEditor.Name = "textEditor"
        Me.textEditor.OcxState = CType(resources.GetObject("textEditor.OcxState"), System.Windows.Forms.AxHost.State)
        Me.textEditor.Size = New System.Drawing.Size(547, 524)
        Me.textEditor.TabIndex = 13
        '
        'zoomViewer
        '
        Me.zoomViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.zoomViewer.Enabled = True
        Me.zoomViewer.Location = New System.Drawing.Point(0, 0)
        Me.zoomViewer.Name = "zoomViewer"
        Me.zoomViewer.OcxState = CType(resources.GetObject("zoomViewer.OcxState"), System.Windows.Forms.AxHost.State)
        Me.zoomViewer.Size = New System.Drawing.Size(1065, 185)
        Me.zoomViewer.TabIndex = 14
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.openButton)
        Me.Panel1.Controls.Add(Me.recognizeButton)
        Me.Panel1.Controls.Add(Me.validateButton)
        Me.Panel1.Controls.Add(Me.exportButton)
        Me.Panel1.Controls.Add(Me.closeButton)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1238, 61)
        Me.Panel1.TabIndex = 15
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 61)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.documentViewer)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1238, 713)
        Me.SplitContainer1.SplitterDistance = 169
        Me.SplitContainer1.TabIndex = 16
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer2.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.zoomViewer)
        Me.SplitContainer2.Size = New System.Drawing.Size(1065, 713)
        Me.SplitContainer2.SplitterDistance = 524
        Me.SplitContainer2.TabIndex = 15
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.imageViewer)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.textEditor)
        Me.SplitContainer3.Size = New System.Drawing.Size(1065, 524)
        Me.SplitContainer3.SplitterDistance = 514
        Me.SplitContainer3.TabIndex = 0
        '
        'VisualComponentsForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(1238, 774)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "VisualComponentsForm"
        Me.Text = "Visual Components Demo"
        CType(Me.documentViewer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imageViewer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.textEditor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.zoomViewer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
