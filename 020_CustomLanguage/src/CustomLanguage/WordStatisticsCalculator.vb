' Counts recognized words after processing by walking each page's layout down through blocks, text
' and paragraphs, totalling every word and those the engine flags as dictionary words. All
' counting happens in the constructor, so the two read-only properties just return totals that are
' fixed once construction ends.
Namespace CustomLanguage
Public Class WordStatisticsCalculator

#Region "Fields"

	Private _AllWordsCount As Integer
	Private _DictionaryWordsCount As Integer

#End Region

#Region "Constructors"

	''' <summary>
	''' Totals accumulate across pages, and a document with no pages leaves both counts at zero.
	''' </summary>
	Public Sub New(ByVal FRDocument As FREngine.FRDocument)
		Dim PageIndex As Integer
		For PageIndex = 0 To FRDocument.Pages.Count - 1
			CalculateStatisticsForLayout(FRDocument.Pages.Element(PageIndex).Layout)
		Next
	End Sub

#End Region


#Region "Properties"

	Public ReadOnly Property AllWordsCount() As Integer
		Get
			AllWordsCount = _AllWordsCount
		End Get
	End Property

	Public ReadOnly Property DictionaryWordsCount() As Integer
		Get
			DictionaryWordsCount = _DictionaryWordsCount
		End Get
	End Property

#End Region


#Region "Methods"

	Private Sub CalculateStatisticsForLayout(ByVal Layout As FREngine.Layout)
		Dim Blocks As FREngine.LayoutBlocks = Layout.Blocks
		Dim BlockIndex As Integer
		For BlockIndex = 0 To Blocks.Count - 1
			CalculateStatisticsForBlock(Blocks.Element(BlockIndex))
		Next
	End Sub

	Private Sub CalculateStatisticsForBlock(ByVal Block As FREngine.Block)
		' Only text blocks are counted; blocks of any other type add nothing.
		If Block.Type = FREngine.BlockTypeEnum.BT_Text Then
			CalculateStatisticsForText(Block.GetAsTextBlock.Text)
		End If
	End Sub

	Private Sub CalculateStatisticsForText(ByVal Text As FREngine.Text)
		Dim Paragraphs As FREngine.Paragraphs = Text.Paragraphs
		Dim ParagraphIndex As Integer
		For ParagraphIndex = 0 To Paragraphs.Count - 1
			CalculateStatisticsForParagraph(Paragraphs.Element(ParagraphIndex))
		Next
	End Sub

	Private Sub CalculateStatisticsForParagraph(ByVal Paragraph As FREngine.Paragraph)
		' For example, a paragraph of 5 words of which 3 are dictionary words adds 5 here and 3 in
		' the loop below.
		_AllWordsCount = _AllWordsCount + Paragraph.Words.Count

		Dim WordIndex As Integer
		For WordIndex = 0 To Paragraph.Words.Count - 1
			If Paragraph.Words.Element(WordIndex).IsWordFromDictionary Then
				_DictionaryWordsCount = _DictionaryWordsCount + 1
			End If
		Next
	End Sub

#End Region

End Class
End Namespace
