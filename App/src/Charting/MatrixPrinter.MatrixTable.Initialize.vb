Namespace Charting
Partial Module MatrixPrinter

	Partial Public Structure MatrixTable
		''' <summary>
		''' Starts a table afresh: no blocks, rows or columns (Resize sizes them), no labels,
		''' titles, corner texts or footers, every flag off.
		''' </summary>
		Public Sub Initialize()
			Resize(0, 0, 0)
			CornerLabel = ""
			ColumnHeading2 = ""
			SectionTitle2 = ""
			SectionTreeTitleAdd2 = ""
			CustomWidthsText = ""
			RowLabels2 = Nothing
			CornerTexts = Nothing
			Footers = Nothing
			CornerTextCount = 0
			FooterCount = 0
			NumHeaders2 = 0
			HideColumnHeaders2 = 0
			IgnoreColumnWidths = 0
			HeaderStyle = 0
			ColumnJustify = 0
			WidthMode = 0
			ShowLabels = False
			ShowTotal = False
			BoldColumnLabels2 = False
			BoldRowLabels2 = False
			BoldHeaders2 = False
			UnderlineHeaders2 = False
			DoubleSpace2 = False
		End Sub
	End Structure

End Module
End Namespace
