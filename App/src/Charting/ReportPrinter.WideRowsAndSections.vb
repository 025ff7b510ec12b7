' Writes wide report rows and picture sections, all through the shared `he` record and the
' `Tolerances.PageLayout` counters. `WriteCell` and `WriteFields` pack fifteen value and format
' pairs into 1-based arrays and pass them to the row writers. The shorter `WriteSections`
' overloads fill in empty strings and forward to the full form. The full form sizes the layout
' from the first picture, writes the heading and records the section. It then inserts every
' picture in a grid whose width depends on `he.PictureSizeFlag`, calling `PrintReport` when the
' next row would pass `MaxCount`.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Namespace Charting
Partial Module ReportPrinter

    ''' <summary>
    ''' Each value is paired with the cell format at the same position, so `valueN` and `cellN` must
    ''' refer to the same column.
    ''' </summary>
    Public Sub WriteCell(ByVal value1 As Object, ByVal cell1 As PlotData.Cell3, ByVal value2 As Object, ByVal cell2 As PlotData.Cell3, ByVal value3 As Object, ByVal cell3 As PlotData.Cell3, ByVal value4 As Object, ByVal cell4 As PlotData.Cell3, ByVal value5 As Object, ByVal cell5 As PlotData.Cell3, ByVal value6 As Object, ByVal cell6 As PlotData.Cell3, ByVal value7 As Object, ByVal cell7 As PlotData.Cell3, ByVal value8 As Object, ByVal cell8 As PlotData.Cell3, ByVal value9 As Object, ByVal cell9 As PlotData.Cell3, ByVal value10 As Object, ByVal cell10 As PlotData.Cell3, ByVal value11 As Object, ByVal cell11 As PlotData.Cell3, ByVal value12 As Object, ByVal cell12 As PlotData.Cell3, ByVal value13 As Object, ByVal cell13 As PlotData.Cell3, ByVal value14 As Object, ByVal cell14 As PlotData.Cell3, ByVal value15 As Object, ByVal cell15 As PlotData.Cell3, ByVal he As PlotData.HeType)
        ' The arrays are sized 15, so indexes run 0 to 15. Index 0 is never filled, which keeps
        ' value N at index N for `WriteFormattedRow`.
        Dim values(15) As Object
        values(1) = value1
        values(2) = value2
        values(3) = value3
        values(4) = value4
        values(5) = value5
        values(6) = value6
        values(7) = value7
        values(8) = value8
        values(9) = value9
        values(10) = value10
        values(11) = value11
        values(12) = value12
        values(13) = value13
        values(14) = value14
        values(15) = value15
        Dim cells(15) As PlotData.Cell3
        cells(1) = cell1
        cells(2) = cell2
        cells(3) = cell3
        cells(4) = cell4
        cells(5) = cell5
        cells(6) = cell6
        cells(7) = cell7
        cells(8) = cell8
        cells(9) = cell9
        cells(10) = cell10
        cells(11) = cell11
        cells(12) = cell12
        cells(13) = cell13
        cells(14) = cell14
        cells(15) = cell15
        WriteFormattedRow(values, cells, he)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Works like `WriteCell`, but each value carries an integer style instead of a cell format,
    ''' and the pair goes to `WriteStyledRow`.
    ''' </summary>
    Public Sub WriteFields(ByVal value1 As Object, ByVal style1 As Integer, ByVal value2 As Object, ByVal style2 As Integer, ByVal value3 As Object, ByVal style3 As Integer, ByVal value4 As Object, ByVal style4 As Integer, ByVal value5 As Object, ByVal style5 As Integer, ByVal value6 As Object, ByVal style6 As Integer, ByVal value7 As Object, ByVal style7 As Integer, ByVal value8 As Object, ByVal style8 As Integer, ByVal value9 As Object, ByVal style9 As Integer, ByVal value10 As Object, ByVal style10 As Integer, ByVal value11 As Object, ByVal style11 As Integer, ByVal value12 As Object, ByVal style12 As Integer, ByVal value13 As Object, ByVal style13 As Integer, ByVal value14 As Object, ByVal style14 As Integer, ByVal value15 As Object, ByVal style15 As Integer, ByVal he As PlotData.HeType)
        Dim values(15) As Object
        values(1) = value1
        values(2) = value2
        values(3) = value3
        values(4) = value4
        values(5) = value5
        values(6) = value6
        values(7) = value7
        values(8) = value8
        values(9) = value9
        values(10) = value10
        values(11) = value11
        values(12) = value12
        values(13) = value13
        values(14) = value14
        values(15) = value15
        ' Index 0 of the styles array stays at its default of 0, matching the unused slot 0 of
        ' `values`.
        Dim styles(15) As Integer
        styles(1) = style1
        styles(2) = style2
        styles(3) = style3
        styles(4) = style4
        styles(5) = style5
        styles(6) = style6
        styles(7) = style7
        styles(8) = style8
        styles(9) = style9
        styles(10) = style10
        styles(11) = style11
        styles(12) = style12
        styles(13) = style13
        styles(14) = style14
        styles(15) = style15
        WriteStyledRow(values, styles, he)
        Exit Sub
    End Sub
    ''' <summary>The procedures' forms of WriteSections: with a suffix and no subtitle, and with neither.</summary>
    Public Sub WriteSections(ByRef pictureCount As Integer, ByRef title As String, ByRef suffix As String, ByRef sectionIndex As Integer, ByRef sectionType As Integer, ByRef rulerIndex As Integer, ByRef wmfNames() As String, ByRef sectionNumber As Integer, ByRef notes() As String, ByRef rulers() As PlotData.RulerType, ByRef sections() As PlotData.SectionListType, ByRef he As PlotData.HeType)
        WriteSections(pictureCount, title, suffix, "", sectionIndex, sectionType, rulerIndex, wmfNames, sectionNumber, notes, rulers, sections, he)
    End Sub

    ''' <summary>
    ''' Passing empty strings for both suffix and subtitle means the full form skips the suffix
    ''' check and writes the bare title.
    ''' </summary>
    Public Sub WriteSections(ByRef pictureCount As Integer, ByRef title As String, ByRef sectionIndex As Integer, ByRef sectionType As Integer, ByRef rulerIndex As Integer, ByRef wmfNames() As String, ByRef sectionNumber As Integer, ByRef notes() As String, ByRef rulers() As PlotData.RulerType, ByRef sections() As PlotData.SectionListType, ByRef he As PlotData.HeType)
        WriteSections(pictureCount, title, "", "", sectionIndex, sectionType, rulerIndex, wmfNames, sectionNumber, notes, rulers, sections, he)
    End Sub

    Public Sub WriteSections(ByRef pictureCount As Integer, ByRef title As String, ByRef suffix As String, ByRef subtitle As String, ByRef sectionIndex As Integer, ByRef sectionType As Integer, ByRef rulerIndex As Integer, ByRef wmfNames() As String, ByRef sectionNumber As Integer, ByRef notes() As String, ByRef rulers() As PlotData.RulerType, ByRef sections() As PlotData.SectionListType, ByRef he As PlotData.HeType)
        Dim columnIndex As Integer
        Dim pictureIndex As Integer
        Dim labelText As String
        Dim fullTitle As String
        Dim row As Integer
        Dim col As Integer
        ' When `pictureCount` is zero or negative, nothing is written, no section is added and no
        ' commit happens. Otherwise `wmfNames` must have at least index 1, because the first
        ' picture sizes the layout.
        If pictureCount > 0 Then
            he.WmfName = wmfNames(1)
            ScalePictureToPage(he)
            ' Row height in lines plus a margin of 4: the picture's height in inches at the page's
            ' lines per inch (TwipsPerPoint). For example, a PictureHeight of 3 at 6 gives 22.
            Tolerances.PageLayout.ColumnCount = CInt(he.PictureHeight * ReportSettings.LayoutSettings.TwipsPerPoint + 4)
            ' The title ruler is set only while its `Style` is Nothing, so the first ruler stays
            ' in place for later sections that reuse the same `he`.
            If he.TitleRuler.Style Is Nothing Then
                ApplyTabsToSelection(rulers(1), he)
                he.TitleRuler = rulers(1)
            End If
            ' `PrintReport` runs once the title ruler's tabs are applied, before the heading is
            ' written. The section ruler then replaces those tabs for the heading and the
            ' pictures.
            PrintReport(he)
            ApplyTabsToSelection(rulers(rulerIndex), he)
            row = 1
            col = 1
            SetPosition(he, row, col)
            labelText = title
            ' The subtitle is wrapped between two resource strings only when it is non-empty. With
            ' an empty subtitle, `fullTitle` equals `title`.
            fullTitle = title & If(subtitle <> "", ResourceStrings.GetString(49368) & subtitle & ResourceStrings.GetString(36886), "")
            ' With `ReverseOrder` at 0, the label shows the full title. For any other value it
            ' shows only `title`, while `WriteLabel` still receives both forms.
            If Tolerances.ReverseOrder = 0 Then labelText = fullTitle
            WriteLabel(labelText, fullTitle, 0, he)
            If suffix <> "" Then
                ' The suffix is written only when the label does not already end with it. For
                ' example, label "Part A" with suffix "A" writes nothing more, while label "Part
                ' B" with suffix "A" adds "A".
                If VB.Right(labelText, Len(suffix)) <> suffix Then
                    WriteCell(suffix, 0, he)
                End If
            End If
            ' The section is recorded after its heading and before any picture, so a page break
            ' among the pictures still follows the recorded section.
            AddSection(sectionType, sectionIndex, sectionNumber, sections)
            col = 0
            row = 0
            SetPosition(he, col, row)
            WriteCell("", 0, he)

            ' The flag sets how many pictures share a row. Flags 3 and 13 give three, 4 and 14
            ' give four, and the listed single-picture flags give one. Every other flag gives two.
            ' `BeforeTab` adds a tab before a picture, and `AfterLF` ends the row after it.
            Select Case he.PictureSizeFlag
                Case 3, 13
                    columnIndex = 0
                    For pictureIndex = 1 To pictureCount
                        columnIndex = columnIndex + 1
                        ' `columnIndex` cycles 1, 2, 3. The third picture sets `AfterLF` and
                        ' resets the counter, so pictures 1–3 form one row and picture 4 starts
                        ' the next row at column 1.
                        Select Case columnIndex
                            Case 1
                                he.BeforeTab = 0
                                he.AfterLF = 0
                            Case 2
                                he.BeforeTab = 1
                                he.AfterLF = 0
                            Case Else
                                he.BeforeTab = 1
                                he.AfterLF = 1
                                columnIndex = 0
                        End Select
                        ' The last picture always ends its row, even a partial one. For example,
                        ' with 5 pictures and three per row, picture 5 sits in column 2 but still
                        ' gets `AfterLF` = 1.
                        If pictureIndex = pictureCount Then
                            he.AfterLF = 1
                        End If
                        he.WmfName = wmfNames(pictureIndex)
                        InsertPicture(he)
                        ' The section ruler is reapplied after every picture, so each following
                        ' picture and any later text use the section's tab stops.
                        ApplyTabsToSelection(rulers(rulerIndex), he)
                        ' Fit checks run only at the end of a row with more pictures to come. A
                        ' break is never added after the final row. For example, with LineCount
                        ' 40, row height 22 and MaxCount 54 lines, the next row would overflow, so
                        ' PrintReport runs first.
                        If he.AfterLF = 1 And pictureIndex < pictureCount Then
                            If Tolerances.PageLayout.LineCount + Tolerances.PageLayout.ColumnCount > ReportSettings.LayoutSettings.MaxCount Then
                                PrintReport(he)
                            End If
                        End If
                    Next
                Case 4, 14
                    he.BeforeTab = 0
                    he.AfterLF = 1
                    columnIndex = 0
                    For pictureIndex = 1 To pictureCount
                        columnIndex = columnIndex + 1
                        ' Columns 2 and 3 both take a leading tab without a line feed, and the
                        ' fourth column closes the row. Four pictures therefore sit side by side.
                        Select Case columnIndex
                            Case 1
                                he.BeforeTab = 0
                                he.AfterLF = 0
                            Case 2, 3
                                he.BeforeTab = 1
                                he.AfterLF = 0
                            Case Else
                                he.BeforeTab = 1
                                he.AfterLF = 1
                                columnIndex = 0
                        End Select
                        If pictureIndex = pictureCount Then
                            he.AfterLF = 1
                        End If
                        he.WmfName = wmfNames(pictureIndex)
                        InsertPicture(he)
                        ApplyTabsToSelection(rulers(rulerIndex), he)
                        If he.AfterLF = 1 And pictureIndex < pictureCount Then
                            If Tolerances.PageLayout.LineCount + Tolerances.PageLayout.ColumnCount > ReportSettings.LayoutSettings.MaxCount Then
                                PrintReport(he)
                            End If
                        End If
                    Next
                Case 1, 2, 5, 6, 8, 9, 11, 12, 17, 18, 20, 21
                    ' Each picture starts at the margin and ends its own row, so the fit check
                    ' runs after every picture except the last.
                    he.BeforeTab = 0
                    he.AfterLF = 1
                    For pictureIndex = 1 To pictureCount
                        he.WmfName = wmfNames(pictureIndex)
                        InsertPicture(he)
                        ApplyTabsToSelection(rulers(rulerIndex), he)
                        If he.AfterLF = 1 And pictureIndex < pictureCount Then
                            If Tolerances.PageLayout.LineCount + Tolerances.PageLayout.ColumnCount > ReportSettings.LayoutSettings.MaxCount Then
                                PrintReport(he)
                            End If
                        End If
                    Next
                Case Else
                    ' Both flags start at 1 so the first toggle sets them to 0. With 3 pictures
                    ' the flags go (0,0), (1,1), then (0,1), where the last line feed is forced.
                    he.BeforeTab = 1
                    he.AfterLF = 1
                    For pictureIndex = 1 To pictureCount
                        If he.BeforeTab = 0 Then
                            he.BeforeTab = 1
                        Else
                            he.BeforeTab = 0
                        End If
                        If he.AfterLF = 0 Then
                            he.AfterLF = 1
                        Else
                            he.AfterLF = 0
                        End If
                        If pictureIndex = pictureCount Then
                            he.AfterLF = 1
                        End If
                        he.WmfName = wmfNames(pictureIndex)
                        InsertPicture(he)
                        ApplyTabsToSelection(rulers(rulerIndex), he)
                        If he.AfterLF = 1 And pictureIndex < pictureCount Then
                            If Tolerances.PageLayout.LineCount + Tolerances.PageLayout.ColumnCount > ReportSettings.LayoutSettings.MaxCount Then
                                PrintReport(he)
                            End If
                        End If
                    Next
            End Select
            ' The final commit needs room for two more lines and a non-empty title. For example,
            ' with `MaxCount` 54, a `LineCount` of 51 commits (53 < 54), but 52 does not (54 is
            ' not below 54).
            If Tolerances.PageLayout.LineCount + 2 < ReportSettings.LayoutSettings.MaxCount Then
                If title <> "" Then
                    Commit(he)
                End If
            End If
        End If
    End Sub
End Module
End Namespace
