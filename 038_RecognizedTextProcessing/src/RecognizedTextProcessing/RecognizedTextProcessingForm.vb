Imports Microsoft.VisualBasic
Imports System
Imports System.Security.Permissions
Imports System.IO

Imports FREngine

Namespace RecognizedTextProcessing
    Partial Friend Class RecognizedTextProcessingForm

#Region "Upgrade Support "
        Private Shared m_vb6FormDefInstance As RecognizedTextProcessingForm
        Private Shared m_InitializingDefInstance As Boolean
        <System.STAThread()> _
        Public Shared Sub Main()
            Application.Run(New RecognizedTextProcessingForm)
        End Sub
        Public Shared Property DefInstance() As RecognizedTextProcessingForm
            Get
                If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                    ' This flag makes the constructor register the instance being built as the
                    ' default.
                    m_InitializingDefInstance = True
                    m_vb6FormDefInstance = New RecognizedTextProcessingForm()
                    m_InitializingDefInstance = False
                End If
                ' A new default instance is created whenever the previous one was disposed.
                DefInstance = m_vb6FormDefInstance
            End Get
            Set(ByVal Value As RecognizedTextProcessingForm)
                m_vb6FormDefInstance = Value
            End Set
        End Property
#End Region

        Public Sub New()
            MyBase.New()
            If m_vb6FormDefInstance Is Nothing Then
                If m_InitializingDefInstance Then
                    m_vb6FormDefInstance = Me
                Else
                    Try
                        ' For the start-up form, the first instance created is the default instance.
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

        ''' <summary>
        ''' These counters are shared by the whole recursive walk and are reset only by
        ''' ClearStatistics.
        ''' </summary>
        Private SuspiciousSymbolsCount As Integer
        Private UnrecognizedSymbolsCount As Integer
        Private AllSymbolsCount As Integer
        Private AllWordsCount As Integer
        Private NotDictionaryWordsCount As Integer

        '------------------------------------------------------------------------
        '   ProcessImage
        '
        '   Demostrates:
        '       Creating an FRDocument instance via the CreateFRDocument method
        '       Adding an image file to an FRDocument
        '       Recognizing and processing a document via the Process method
        '       Statistics calculation
        '------------------------------------------------------------------------
        Private Sub ProcessImage()

            Dim Document As FRDocument ' Engine object holding an OCRed document

            ' The document is created before the Try so the Finally always has an object to close.
            ' If creation throws, the exception goes to Go_Click instead.
            Document = Engine.CreateFRDocument()
            Try
                Dim PageIndex As Integer

                ' Load the image into the document
                DisplayMessage("Loading image...")
                Document.AddImageFile(Path.Combine(VBSamplesConfig.GetSamplesFolder, "SampleImages\Demo.tif"), Nothing, Nothing)

                ' Process the document
                DisplayMessage("Recognizing...")
                Document.Process(Nothing, Nothing, Nothing)

                ' Calculate statistics
                DisplayMessage("Calculating statistics...")

                ' Statistics are calculated for each page separately
                ClearStatistics()
                ' The counters are reset once and every page adds to them, so the displayed
                ' figures are totals over all pages.
                For PageIndex = 0 To Document.Pages.Count - 1
                    CalculateStatisticsForLayout(Document.Pages(PageIndex).Layout)
                Next

                ' Display calculated statistics
                displayStatistics()

            Catch exception As Exception
                ' Errors here are shown and swallowed. Go_Click's own handler therefore only sees
                ' errors from loading and profile setup.
                MsgBox(exception.Message)
            Finally
                ' Always do this if you have called the CreateFRDocument method earlier.
                ' This method must be called for Abbyy Engine to release the resources
                ' allocated for an FRDocument object.
                Document.Close()
            End Try

        End Sub

        Private Sub Go_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Go.Click
            ' The button stays disabled for the whole load, process and unload cycle.
            Go.Enabled = False
            Try
                DisplayMessage("Initializing Engine...")
                LoadFREngine()
                DisplayMessage("Loading predefined profile for Engine...")
                Engine.LoadPredefinedProfile("Default")
                Engine.ParentWindow = Me.Handle.ToInt32
                Engine.ApplicationTitle = Me.Text

                ProcessImage()
            Catch exception As Exception
                MsgBox(exception.Message)
            Finally
                DisplayMessage("Deinitializing Engine...")
                ' The engine is unloaded after every run, so each click initializes it again.
                UnloadFREngine()
                DisplayMessage("")
            End Try
            Go.Enabled = True
        End Sub

        Private Sub DisplayMessage(ByRef text As String)
            Status.Text = text
            ' The whole run happens on the UI thread, so without Refresh the status text would not
            ' repaint until the click handler returns.
            Status.Refresh()
        End Sub

        ''' <summary>
        ''' End stops the process at once, skipping form closing events.
        ''' </summary>
        Private Sub Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
            End
        End Sub

        ' ---------------------------------------------------------------------
        ' Tasks necessary for calculating statistics
        ' ---------------------------------------------------------------------
        Private Sub ClearStatistics()
            SuspiciousSymbolsCount = 0
            UnrecognizedSymbolsCount = 0
            AllSymbolsCount = 0
            AllWordsCount = 0
            NotDictionaryWordsCount = 0
        End Sub

        Private Sub CalculateStatisticsForLayout(ByVal Layout As Layout)
            Dim Blocks As LayoutBlocks
            Dim BlockIndex As Integer

            ' A layout consists of blocks: text blocks, table blocks, barcode blocks,
            ' image blocks, and so on. To get all the text on a layout, process all its text blocks
            ' and, in case there are table blocks, process all the text blocks they might contain

            ' Get the layout blocks
            Blocks = Layout.Blocks

            ' Calculate statistics for every block
            For BlockIndex = 0 To Blocks.Count - 1
                CalculateStatisticsForBlock(Blocks(BlockIndex))
            Next
        End Sub

        ''' <summary>
        ''' Only text and table blocks contribute, and other block types are skipped. Table cells
        ''' come back through here, so nested tables are counted too.
        ''' </summary>
        Private Sub CalculateStatisticsForBlock(ByVal Block As Block)
            If Block.Type = BlockTypeEnum.BT_Text Then
                CalculateStatisticsForTextBlock(Block.GetAsTextBlock())
            ElseIf Block.Type = BlockTypeEnum.BT_Table Then
                CalculateStatisticsForTableBlock(Block.GetAsTableBlock())
            End If
        End Sub

        Private Sub CalculateStatisticsForTextBlock(ByVal TextBlockProperties As TextBlock)
            ' The Text property of TextBlock contains the recognized text
            CalculateStatisticsForText(TextBlockProperties.Text)
        End Sub

        Private Sub CalculateStatisticsForTableBlock(ByVal TableBlockProperties As TableBlock)
            Dim CellIndex As Integer

            ' Calculate statistics for every cell in the table
            For CellIndex = 0 To TableBlockProperties.Cells.Count - 1
                ' Each cell holds its own block, which may itself be a table.
                CalculateStatisticsForBlock(TableBlockProperties.Cells(CellIndex).Block)
            Next
        End Sub

        Private Sub CalculateStatisticsForText(ByVal Text As Text)
            Dim ParagraphIndex As Integer
            Dim Paragraphs As Paragraphs
            Paragraphs = Text.Paragraphs

            ' Calculate statistics for every paragraph in the text
            For ParagraphIndex = 0 To Paragraphs.Count - 1
                CalculateStatisticsForParagraph(Paragraphs(ParagraphIndex))
            Next
        End Sub

        Private Sub CalculateStatisticsForParagraph(ByVal Paragraph As Paragraph)
            CalculateCharStatisticsForParagraph(Paragraph)
            CalculateWordStatisticsForParagraph(Paragraph)
        End Sub

        Private Sub CalculateCharStatisticsForParagraph(ByVal Paragraph As Paragraph)
            Dim CharIndex As Integer

            ' Calculate statistics for every char in the text
            For CharIndex = 0 To Paragraph.Text.Length - 1
                CalculateStatisticsForChar(Paragraph, CharIndex)
            Next
        End Sub

        Private Sub CalculateStatisticsForChar(ByVal Paragraph As Paragraph, ByVal CharIndex As Integer)
            Dim CharProperties As CharParams

            ' A new CharParams is created for every character and filled by GetCharParams.
            CharProperties = Engine.CreateCharParams()
            Paragraph.GetCharParams(CharIndex, CharProperties)

            ' Suspicious and unrecognized are checked independently, so one character can add to
            ' both, and spaces are checked as well.
            If CharProperties.IsSuspicious Then
                SuspiciousSymbolsCount = SuspiciousSymbolsCount + 1
            End If

            ' A character counts as unrecognized only when it equals '^' (see
            ' IsUnrecognizedSymbol).
            If IsUnrecognizedSymbol(Paragraph.Text.Chars(CharIndex)) Then
                UnrecognizedSymbolsCount = UnrecognizedSymbolsCount + 1
            End If

            ' Mid is 1-based, hence CharIndex + 1. Only spaces are excluded, so line breaks and
            ' tabs are counted. Example: "ab c" counts 3.
            If Mid(Paragraph.Text, CharIndex + 1, 1) <> " " Then
                AllSymbolsCount = AllSymbolsCount + 1
            End If
        End Sub

        Private Sub CalculateWordStatisticsForParagraph(ByVal Paragraph As Paragraph)
            Dim WordIndex As Integer

            ' Every word adds to the total, and the loop below counts the subset not found in the
            ' dictionary.
            AllWordsCount = AllWordsCount + Paragraph.Words.Count

            For WordIndex = 0 To Paragraph.Words.Count - 1
                If Paragraph.Words(WordIndex).IsWordFromDictionary = False Then
                    NotDictionaryWordsCount = NotDictionaryWordsCount + 1
                End If
            Next
        End Sub

        Private Function IsUnrecognizedSymbol(ByVal symbol As Char) As Boolean
            ' Assigns to the function name. The right side is a comparison, not an assignment.
            IsUnrecognizedSymbol = symbol = "^"c
        End Function

        Private Sub displayStatistics()
            labelAllSymbols.Text = "All symbols: " & AllSymbolsCount.ToString()
            labelSuspiciosSymbols.Text = "Suspicious symbols: " & SuspiciousSymbolsCount.ToString()
            labelUnrecognizedSymbols.Text = "Unrecognized symbols: " & UnrecognizedSymbolsCount.ToString()
            labelAllWords.Text = "All words: " & AllWordsCount.ToString()
            labelNotDictionaryWords.Text = "Non-dictionary words: " & NotDictionaryWordsCount.ToString()
        End Sub
    End Class
End Namespace
