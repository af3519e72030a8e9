' Runs a recognition demo from a Windows form. Clicking Go loads the engine, processes one sample
' image with a text language copied from English whose only dictionary is a small user dictionary
' built on the fly, then shows how many recognized words came from that dictionary. Go_Click owns
' the engine's lifetime and calls ProcessImage, which in turn calls MakeTextLanguage,
' SetDictionary and MakeDictionary, so all of them rely on the shared Engine being loaded first.
' The shared default-instance members keep one reusable form reachable through DefInstance.
Imports FREngine

Namespace CustomLanguage
Partial Friend Class CustomLanguageForm

	<STAThread()> Public Shared Sub Main()
		System.Windows.Forms.Application.Run(New CustomLanguageForm)
	End Sub

	Public Sub New()
		MyBase.New()
		' Only the first instance can become the default; later instances leave it unchanged.
		If m_vb6FormDefInstance Is Nothing Then
			' The flag is set only while the DefInstance getter is constructing, so that instance
			' records itself here.
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				' Any reflection failure, such as an entry point of Nothing, is swallowed so
				' construction still goes on.
				Try
					'For the start-up form, the first instance created is the default instance.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As CustomLanguageForm
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As CustomLanguageForm
		Get
			' A disposed default form is replaced by a new one, so callers do not get back a
			' closed window.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New CustomLanguageForm
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As CustomLanguageForm)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region

	Private DictionaryFileName As String = System.IO.Path.Combine(VBSamplesConfig.GetSamplesFolder(), "SampleImages\Demo.amd")

	Private Sub ProcessImage()
		Dim FRDocument As FREngine.FRDocument = FRENgineLoader.Engine.CreateFRDocument
		' The inner Try reports processing errors itself, and the outer Finally closes the
		' document either way, so failures here do not reach the handler in Go_Click.
		Try
			Try
				DisplayMessage("Loading image...")
				FRDocument.AddImageFile(System.IO.Path.Combine(VBSamplesConfig.GetSamplesFolder(), "SampleImages\Demo.tif"), Nothing, Nothing)

				DisplayMessage("Recognizing...")
				Dim PageProcessingParams As FREngine.PageProcessingParams = FRENgineLoader.Engine.CreatePageProcessingParams
				' Set before Process so that recognition uses the custom language and its
				' dictionary.
				PageProcessingParams.RecognizerParams.TextLanguage = MakeTextLanguage()

				FRDocument.Process(PageProcessingParams, Nothing, Nothing)

				DisplayMessage("Calculating statistics...")
				Dim WordStatisticsCalculator As New WordStatisticsCalculator(FRDocument)
				DisplayStatistics(WordStatisticsCalculator)

			Catch ex As Exception
				MsgBox(ex.Message)
			End Try
		Finally
			FRDocument.Close()
		End Try
	End Sub

	Private Sub Go_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Go.Click
		' Kept disabled for the whole run so a second click cannot start another load while the
		' engine is in use.
		Go.Enabled = False
		Try
			DisplayMessage("Initializing Engine...")
			FRENgineLoader.LoadFREngine()

			DisplayMessage("Loading profile...")
			Engine.LoadPredefinedProfile("Default")
			Engine.ParentWindow = Me.Handle.ToInt32()
			Engine.ApplicationTitle = Me.Text

			ProcessImage()

		Catch ex As Exception
			MsgBox(ex.Message)
		Finally
			' Runs after success or failure, so unloading is attempted and the status line is
			' cleared in both cases.
			DisplayMessage("Deinitializing Engine...")
			FRENgineLoader.UnloadFREngine()
			DisplayMessage("")

		End Try
		Go.Enabled = True
	End Sub

	Private Sub DisplayMessage(ByRef text As String)
		Status.Text = text
		' The work runs on the UI thread, so Refresh makes the label repaint before the next long
		' step starts.
		Status.Refresh()
	End Sub

	Private Sub Close_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButton.Click
		'Close application window
		End
	End Sub

	Private Sub MakeDictionary()
		' A new dictionary is created at DictionaryFileName on every run, and all three words get
		' the same weight of 100.
		Dim Dictionary As FREngine.Dictionary = Engine.CreateNewDictionary(DictionaryFileName, 1033) 'English
		Dictionary.Name = "SampleUserDictionary"
		Dictionary.AddWord("the", 100)
		Dictionary.AddWord("a", 100)
		Dictionary.AddWord("an", 100)
	End Sub

	Private Function MakeTextLanguage() As FREngine.TextLanguage
		Dim TextLanguage As FREngine.TextLanguage = Engine.CreateTextLanguage

		' Starting from a copy of English keeps its settings, so only the names and the
		' dictionaries differ.
		Dim EnglishLanguage As FREngine.TextLanguage = Engine.PredefinedLanguages.FindLanguage("English").TextLanguage
		TextLanguage.CopyFrom(EnglishLanguage)

		TextLanguage.InternalName = "SampleTextLanguage"

		' Only the first base language is changed, which assumes the copied language has at least
		' one.
		Dim BaseLanguage As FREngine.BaseLanguage = TextLanguage.BaseLanguages.Element(0)
		BaseLanguage.InternalName = "SampleBaseLanguage"
		SetDictionary(BaseLanguage)

		Return TextLanguage
	End Function

	Private Sub SetDictionary(ByVal BaseLanguage As FREngine.BaseLanguage)
		MakeDictionary()

		Dim DictionaryDescriptions As FREngine.DictionaryDescriptions = BaseLanguage.DictionaryDescriptions
		' Clearing first leaves the user dictionary as the only entry in this base language's
		' list.
		DictionaryDescriptions.RemoveAll()
		Dim UserDictionaryDescription As FREngine.UserDictionaryDescription = Engine.CreateUserDictionaryDesc
		UserDictionaryDescription.FileName = DictionaryFileName
		DictionaryDescriptions.Add(UserDictionaryDescription)
	End Sub

	Private Sub DisplayStatistics(ByVal WordStatisticsCalculator As WordStatisticsCalculator)
		labelAllWords.Text = "All words: " & WordStatisticsCalculator.AllWordsCount.ToString
		labelDictionaryWords.Text = "Dictionary words: " & WordStatisticsCalculator.DictionaryWordsCount.ToString
	End Sub

End Class
End Namespace
