' Hosts the engine's visual components in one form. On load it starts the engine and binds a
' shared synchronizer to the document viewer, image viewer, text editor and zoom viewer. Opening
' images builds a new document that the synchronizer shows in every view, and recognition
' processes it with the synchronizer's page parameters. Export first synthesizes stale page
' structure, then writes RTF. During long operations the views and buttons are locked, and the
' progress handlers pump messages and return the shared cancel flag to the engine.
Imports FREngine
Imports VisualComponents.FREngineLoader
Imports VisualComponents.VBSamplesConfig

Partial Public Class VisualComponentsForm

    ' ComponentSynchronizer
    Public Shared Synchronizer As FineReaderVisualComponents.ComponentSynchronizer

    ' Current document
    Public document As FREngine.FRDocument

    ''' <summary>
    ''' Shared so that the shared DetachValidatorForm can clear it; Nothing means no validator
    ''' window is open, and the next Validate click then builds one.
    ''' </summary>
    Private Shared validatorForm As VisualComponents.ValidatorForm

    ''' <summary>
    ''' Returned as Cancel by both progress handlers and reset to False before opening and
    ''' recognizing.
    ''' </summary>
    Private doCancel As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' These four handlers are wired here, while the other buttons use Handles clauses.
        AddHandler Me.Closed, AddressOf VisualComponentsForm_Closed
        AddHandler Me.Load, AddressOf VisualComponentsForm_Load
        AddHandler closeButton.Click, AddressOf closeButton_Click
        AddHandler recognizeButton.Click, AddressOf recognizeButton_Click
    End Sub

    Private Sub VisualComponentsForm_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            LoadFREngine()
            Engine.LoadPredefinedProfile("Default")
            ' Gives the engine this form's window handle as its parent window.
            Engine.ParentWindow = Me.Handle.ToInt32
            Engine.ApplicationTitle = Me.Text
            ' One synchronizer keeps the four views on the same document and page.
            Synchronizer = New FineReaderVisualComponents.ComponentSynchronizer
            Synchronizer.DocumentViewer = documentViewer.GetOcx()
            Synchronizer.ImageViewer = imageViewer.GetOcx()
            Synchronizer.TextEditor = textEditor.GetOcx()
            Synchronizer.ZoomViewer = zoomViewer.GetOcx()
            AddHandler documentViewer.onProgress, AddressOf viewers_onProgress
            AddHandler imageViewer.onProgress, AddressOf viewers_onProgress
            AddHandler textEditor.onProgress, AddressOf viewers_onProgress
            AddHandler zoomViewer.onProgress, AddressOf viewers_onProgress
            ' The engine is unloaded only when the application exits, not when this form closes,
            ' so the Closed handler can still close the document through it.
            AddHandler Application.ApplicationExit, AddressOf application_onExit
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub VisualComponentsForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If validatorForm IsNot Nothing Then validatorForm.Close()
            If document IsNot Nothing Then
                ' The views are detached before the document they display is closed.
                Synchronizer.Document = Nothing
                document.Close()
                document = Nothing
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ' Replaces the current document with a new one holding the pages of the given images.
    Private Sub openImage(ByVal fileNames() As String)
        If document IsNot Nothing Then
            Synchronizer.Document = Nothing
            document.Close()
        End If
        ' Export and validation wait for the recognition of the new document.
        enableButtonsForTextEditor(False)
        ' The document field now points at the new document, and the progress and page events
        ' below feed the handlers at the end of the form.
        document = FREngineLoader.Engine.CreateFRDocument()
        AddHandler document.OnProgress, AddressOf document_OnProgress
        AddHandler document.OnPageProcessed, AddressOf document_OnPageProcessed
        For Each fileName As String In fileNames
            document.AddImageFile(fileName, Nothing, Nothing)
        Next
        ' The document is handed to the views only after every file has been added, so they see
        ' the full set of pages at once.
        Synchronizer.Document = document
    End Sub

    Private Sub recognizeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        doCancel = False
        enableCommandsAndBasicButtons(False)
        Try
            ' Processing runs on the UI thread; the form stays responsive only because the
            ' progress events call DoEvents. If no images were opened, the document is Nothing and
            ' the error reaches the message box.
            document.Process(Synchronizer.ProcessingParams.PageProcessingParams, Nothing, Nothing)
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
        ' Buttons come back whether processing succeeded or failed, since the Catch swallows the
        ' error.
        enableCommandsAndBasicButtons(True)
    End Sub

    Private Sub closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Close()
    End Sub

    Private Sub openButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles openButton.Click
        Try
            Me.openFileDialog.InitialDirectory = GetSamplesFolder() + "\SampleImages"
            openFileDialog.Multiselect = True
            Dim result As DialogResult = Me.openFileDialog.ShowDialog()
            If result = DialogResult.OK Then
                doCancel = False
                enableCommandsAndBasicButtons(False)
                Try
                    openImage(openFileDialog.FileNames)
                Finally
                    enableCommandsAndBasicButtons(True)
                End Try
                Synchronizer.PageIndex = 0
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub validateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles validateButton.Click
        Try
            ' Only one validator window exists at a time; clicking again while it is open does
            ' nothing.
            If validatorForm Is Nothing Then
                validatorForm = New VisualComponents.ValidatorForm
                validatorForm.Owner = Me
                ' The validator is joined to the synchronizer before it is shown and spell
                ' checking starts.
                Synchronizer.TextValidator = CType(validatorForm.TextValidator.GetOcx(), FineReaderVisualComponents.TextValidator)
                validatorForm.Show()
                validatorForm.TextValidator.Spell(Nothing)
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing both links lets the next Validate click create and attach a fresh window.
    ''' </summary>
    Public Shared Sub DetachValidatorForm()
        Synchronizer.TextValidator = Nothing
        validatorForm = Nothing
    End Sub

    Private Sub exportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles exportButton.Click
        enableCommandsAndBasicButtons(False)
        enableButtonsForTextEditor(False)
        Try
            saveFileDialog.Filter = "RTF files (*.rtf)|*.rtf|All Files (*.*)|*.*"
            Dim result As DialogResult = saveFileDialog.ShowDialog()
            If result = DialogResult.OK Then
                ' Synthesis runs before export so that out-of-date page or document structure is
                ' rebuilt before the RTF is written.
                synthesizeIfNeed()
                document.Export(saveFileDialog.FileName, FileExportFormatEnum.FEF_RTF, Nothing)
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
        enableCommandsAndBasicButtons(True)
        enableButtonsForTextEditor(True)
    End Sub

    ''' <summary>
    ''' Collects the indexes of pages whose structure is out of date. For example, with three pages
    ''' where only page 1 is stale, pages holds {1} and synthesis runs. If no page is stale but the
    ''' document structure is, synthesis runs with an empty collection. Errors are shown here and
    ''' not rethrown, so export still proceeds.
    ''' </summary>
    Private Sub synthesizeIfNeed()
        Try
            Dim pages As LongsCollection = FREngineLoader.Engine.CreateLongsCollection()
            Dim i As Integer
            For i = 0 To document.Pages.Count - 1
                If document.Pages(i).PageStructureOutOfDate Then pages.Add(i)
            Next
            If pages.Count > 0 Or document.DocumentStructureOutOfDate Then
                document.SynthesizePages(pages, Synchronizer.ProcessingParams.SynthesisParamsForDocument)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub enableCommandsAndBasicButtons(ByVal enable As Boolean)
        ' Without a window handle, for example while the form is closing, the controls are left
        ' untouched.
        If Not Me.IsHandleCreated Then Return
        Try
            openButton.Enabled = enable
            recognizeButton.Enabled = enable
            closeButton.Enabled = enable
            ' Locking the views blocks user edits while the engine works on the document.
            documentViewer.Locked = Not enable
            imageViewer.Locked = Not enable
            textEditor.Locked = Not enable
            zoomViewer.Locked = Not enable
            If validatorForm IsNot Nothing Then
                validatorForm.TextValidator.Locked = Not enable
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub enableButtonsForTextEditor(ByVal enable As Boolean)
        If Not Me.IsHandleCreated Then Return
        exportButton.Enabled = enable
        validateButton.Enabled = enable
    End Sub

    ''' <summary>
    ''' The percentage is unused. DoEvents keeps the form painting and handling clicks during long
    ''' view operations.
    ''' </summary>
    Private Sub viewers_onProgress(ByVal Persentage As Integer, ByRef Cancel As Boolean)
        Try
            Application.DoEvents()
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
        Cancel = doCancel
    End Sub

    Private Sub document_OnProgress(ByVal sender As FRDocument, ByVal Percentage As Integer, ByRef Cancel As Boolean)
        Try
            Application.DoEvents()
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
        Cancel = doCancel
    End Sub

    ''' <summary>
    ''' Export and validation are re-enabled as soon as any page reports text recognition complete.
    ''' </summary>
    Private Sub document_OnPageProcessed(ByVal sender As FRDocument, ByVal Percentage As Integer, ByVal Stage As PageProcessingStageEnum)
        Try
            If Stage = PageProcessingStageEnum.PPS_TEXT_RECOGNITION_COMPLETE Then
                enableButtonsForTextEditor(True)
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#Region "Exit"
    Private Sub VisualComponentsForm_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed
        Try
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs once at application exit, after the form has closed its document.
    ''' </summary>
    Private Sub application_onExit(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            UnloadFREngine()
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region

End Class
