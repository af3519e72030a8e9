Imports FREngine

'''<summary>
'''    The EventsHandlingForm form class. Handles all main form events.
'''</summary>
Partial Public Class EventsHandlingForm
    Inherits Form

    ''' <summary>
    ''' Windows Forms requires a single-threaded apartment on the UI thread, so Main must keep
    ''' this attribute.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New EventsHandlingForm)
    End Sub 'Main

    '''<summary>
    '''    The class constructor.
    '''    Initializes the form fields and sets the form caption.
    '''</summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    '''<summary>
    '''    Handles the goButton_Click event (Processes the image and exports results).
    '''</summary>
    '''<param name="sender">
    '''    The object raising this event.
    '''</param>
    '''<param name="e">
    '''    The arguments of this event.
    '''</param>
    '''<remarks>
    '''    Initializes the recognition engine, processes the image 
    '''    and exports the recognition results.
    '''</remarks>
    Private Sub goButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles goButton.Click
        ' The button stays disabled until the engine has been unloaded, so a second run cannot
        ' start while the engine is in use.
        Me.goButton.Enabled = False
        Try
            DisplayMessage("Initializing Engine...")
            LoadFREngine()
            DisplayMessage("Loading predefined profile for Engine...")
            ' The profile is loaded before the window settings and before ProcessImage, so
            ' recognition and export run with these settings.
            Engine.LoadPredefinedProfile("Default")
            ' Any window the engine opens is owned by this form and carries the form caption
            ' as its title.
            Engine.ParentWindow = Me.Handle.ToInt32
            Engine.ApplicationTitle = Me.Text
            ProcessImage()
        Catch ex As Exception
            ' Failures from loading, profile setup and processing all end up here, and the
            ' Finally block still runs afterwards.
            MsgBox(ex.Message)
        Finally
            ' UnloadFREngine returns at once when Engine is Nothing, so this is also safe to
            ' call when LoadFREngine failed before creating the engine.
            DisplayMessage("Deinitializing Engine...")
            UnloadFREngine()
            DisplayMessage("")
            progressBar.Value = 0
        End Try
        Me.goButton.Enabled = True
    End Sub

    '''<summary>
    '''    Opens Demo.tif, recognizes it and exports the result to Demo.rtf beside it.
    '''    Each step's progress event is subscribed only while that step runs.
    '''</summary>
    Private Sub ProcessImage()
        Dim imagesFolder As String = IO.Path.Combine(VBSamplesConfig.GetSamplesFolder, "SampleImages")
        Dim document As FRDocument = Engine.CreateFRDocument()
        Try
            DisplayMessage("Loading image...")
            document.AddImageFile(IO.Path.Combine(imagesFolder, "Demo.tif"), Nothing, Nothing)
            AddHandler document.OnProgress, AddressOf document_RecognitionOnProgress
            document.Process(Nothing, Nothing, Nothing)
            RemoveHandler document.OnProgress, AddressOf document_RecognitionOnProgress
            AddHandler document.OnProgress, AddressOf document_ExportOnProgress
            document.Export(IO.Path.Combine(imagesFolder, "Demo.rtf"), FileExportFormatEnum.FEF_RTF, Nothing)
            RemoveHandler document.OnProgress, AddressOf document_ExportOnProgress
        Finally
            ' Releases the document's resources whether or not the steps succeeded.
            document.Close()
        End Try
    End Sub

    '''<summary>
    '''    Helper function. Displays status text in the status bar.
    '''</summary>
    '''<param name="text">
    '''    The text to display.
    '''</param>
    Private Sub DisplayMessage(ByRef text As String)
        statusBar.Text = text
        ' All work runs on the UI thread, so without Refresh the new text would not be painted
        ' until the click handler returns.
        statusBar.Refresh()
    End Sub

    '''<summary>
    '''    Handles the exitButton_Click event (Closes the form).
    '''</summary>
    '''<param name="sender">
    '''    The object raising this event.
    '''</param>
    '''<param name="e">
    '''    The arguments of this event.
    '''</param>
    Private Sub exitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles exitButton.Click
        Close()
    End Sub

    '''<summary>
    '''    Handles the RecognitionOnProgress event.
    '''    Inserts the text prompting the user to wait in the 
    '''    status bar and displays the progress.
    '''</summary>
    '''<param name="sender">
    '''    The document that is being recognized.
    '''</param>
    '''<param name="Percentage">
    '''    Progress
    '''</param>
    '''<param name="cancel">
    '''    Indicates whether the recognition should be canceled
    '''</param>
    '''<remarks>
    '''    This procedure should be called only after subscription to 
    '''    the event in order for the parameter to be set.
    '''</remarks>
    Private Sub document_RecognitionOnProgress(ByVal sender As FRDocument, _
                    ByVal Percentage As Integer, ByRef cancel As Boolean)
        ' Percentage is assigned directly, so it must stay within the progress bar's default
        ' range of 0 to 100. A value outside that range makes the setter throw. The cancel
        ' flag is left unchanged, so recognition continues.
        DisplayMessage("Recognizing... " + Percentage.ToString + "% recognized")
        progressBar.Value = Percentage
    End Sub

    '''<summary>
    '''    Handles the ExportOnProgress event. Inserts the text 
    '''    instructing the user to wait in the status
    '''    bar and displays the progress.
    '''</summary>
    '''<param name="sender">
    '''    The exporting document.
    '''</param>
    '''<param name="Percentage">
    '''    Progress percentage.
    '''</param>
    '''<param name="cancel">
    '''    Indicates whether the exporting should be canceled 
    '''    (cancel = true).
    '''</param>
    '''<remarks>
    '''    This procedure should be called only after subscription to 
    '''    the event in order for the parameter to be set.
    '''</remarks>
    Private Sub document_ExportOnProgress(ByVal sender As FRDocument, _
                ByVal Percentage As Integer, ByRef cancel As Boolean)
        DisplayMessage("Saving results... " + Percentage.ToString + "% exported")
        ' The same 0 to 100 range applies here, and leaving cancel unchanged lets the export
        ' run to completion.
        progressBar.Value = Percentage
    End Sub

End Class
