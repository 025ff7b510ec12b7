' Fills a TitlesStructure, passed by reference, with preset title text and layouts for three
' report variants. Each builder writes into fixed Title1/Title2 slots, reads its text from
' StringTable2 by numeric key, and resets the comment list to a single note. Slots that a builder
' does not touch keep whatever the caller already held.
Namespace Charting

Partial Module ReportTitleLayout

''' <summary>
''' Slot 3 gets an empty first title but a captioned second title, slots 0 and 1 are cleared, and
''' slot 2 is left as it was.
''' </summary>
Public Sub BuildDefaultTitles(ByRef Titles As ChartStructures.TitlesStructure)

   Titles.Title1(3).Set(0, "")
   Titles.Title1(3).ResetLayout(2)

   Titles.Title2(3).SetCaption(0, StringTable2.GetText(517399))
   Titles.Title2(3).ResetLayout(10)

   Titles.Title1(0).Set(0, "")
   Titles.Title1(0).ResetLayout(2)

   Titles.Title2(0).Set(0, "")
   Titles.Title2(0).ResetLayout(2)

   Titles.Title1(1).Set(0, "")
   Titles.Title1(1).ResetLayout(15)   ' Normality Tests to be placed in this window
   Titles.Title2(1).Set(0, "")
   Titles.Title2(1).ResetLayout(15)
   ' The ReDim discards any existing comments, and only index 1 is filled, so index 0 stays at its
   ' default.
   Titles.NumComments = 1
   ReDim Titles.Comments(1)
   Titles.Comments(1).SetNote(0, StringTable2.GetText(517426))
   Titles.Comments(1).ResetLayout(1)
End Sub

''' <summary>
''' Only slot 2 is changed here, with the first title centred and the second right-justified, so
''' slots 0, 1 and 3 keep their earlier contents.
''' </summary>
Public Sub BuildAlternateTitles(ByRef Titles As ChartStructures.TitlesStructure)

   Titles.Title1(2).Set(0, StringTable2.GetText(355407))
   Titles.Title1(2).SetJustifiedLayout(AxisBuilder.LabelPosition.Standard, AxisBuilder.LabelRotation.None, BRAVATRO.Enums._Justification.Center, BRAVATRO.Enums._Justification.Center)

   Titles.Title2(2).SetCaption(0, StringTable2.GetText(517399))
   Titles.Title2(2).SetJustifiedLayout(AxisBuilder.LabelPosition.Standard, AxisBuilder.LabelRotation.None, BRAVATRO.Enums._Justification.Right, BRAVATRO.Enums._Justification.Center)

   Titles.NumComments = 1
   ReDim Titles.Comments(1)
   Titles.Comments(1).SetNote(0, StringTable2.GetText(517426))
   Titles.Comments(1).ResetLayout(1)
End Sub

Public Sub BuildNumberedTitles(ByRef Titles As ChartStructures.TitlesStructure)

   ' Unlike the default builder, slots 3 and 0 get text with a first argument of 1 instead of 0.
   Titles.Title1(3).Set(1, StringTable2.GetText(517437))
   Titles.Title1(3).ResetLayout(2)

   Titles.Title2(3).Set(1, StringTable2.GetText(517446))
   Titles.Title2(3).ResetLayout(2)

   Titles.Title1(0).Set(1, StringTable2.GetText(355407))
   Titles.Title1(0).ResetLayout(2)

   Titles.Title2(0).Set(1, StringTable2.GetText(517455))
   Titles.Title2(0).ResetLayout(2)

   Titles.Title1(1).Set(0, "")
   Titles.Title1(1).ResetLayout(15)   ' Normality Tests to be placed in this window
   Titles.Title2(1).Set(0, "")
   Titles.Title2(1).ResetLayout(15)
   Titles.NumComments = 1
   ReDim Titles.Comments(1)
   Titles.Comments(1).SetNote(0, StringTable2.GetText(517426))
   Titles.Comments(1).ResetLayout(1)
End Sub

End Module
End Namespace
