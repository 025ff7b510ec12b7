' Writes formatted report text into the editor's TX Text Control and turns values into display
' strings. ApplyCharacterFormat is the core writer: it sets the selection's bold, underline,
' color, font name and size, then its text, and records the applied attributes in Tolerances so
' later calls change only what differs. The AppendSegment routines collect plain values in a
' caller-owned buffer and write it out at a heading or subheading, using FormatValue to turn each
' value into text. InsertSectionField writes a section heading and can also add a document target,
' a bookmark tree node and an entry in PreviousTargets.
Imports TXTextControl
Namespace Charting
Partial Module ReportPrinter
    ''' <summary>
    ''' Writes text at the editor's selection with the cell's formatting. When countLine is True, it
    ''' also adds one to the page layout's line count.
    ''' </summary>
    Public Sub ApplyCharacterFormat(ByVal text As String, ByVal cell As PlotData.Cell3, Optional ByVal countLine As Boolean = True)

        ' The first call sets every attribute, because the Tolerances cache is not yet known to
        ' match the control. Later calls set only the attributes that differ from the cache, so
        ' any code that changes the selection directly must update the cache to match.
        If Tolerances.HasStarted Then
            With ReportSettings.EditorHost.textControl1.Selection
                If Not cell.Font.Bold = Tolerances.LastBold Then
                    .Bold = CBool(cell.Font.Bold)
                    Tolerances.LastBold = cell.Font.Bold
                End If
                If Not cell.Font.Underline = Tolerances.LastUnderline Then
                    ' A Font.Underline of -1, which is the Visual Basic value of True, gives a
                    ' single underline. Any other value turns underline off.
                    If cell.Font.Underline = -1 Then
                        .Underline = TXTextControl.FontUnderlineStyle.Single
                    Else
                        .Underline = TXTextControl.FontUnderlineStyle.None
                    End If
                    Tolerances.LastUnderline = cell.Font.Underline
                End If
                If Not cell.Color = Tolerances.LastColor Then
                    .ForeColor = cell.Color
                    Tolerances.LastColor = cell.Color
                End If
                If cell.Font.FontName <> Tolerances.LastFontName Then
                    .FontName = cell.Font.FontName
                    Tolerances.LastFontName = cell.Font.FontName
                End If
                If cell.Font.Size <> Tolerances.LastFontSize Then
                    ' The control takes the size in twentieths of a point, so a 10 point font is
                    ' sent as 200. The cache keeps the value in points.
                    .FontSize = cell.Font.Size * 20
                    Tolerances.LastFontSize = cell.Font.Size
                End If
                ' Text is assigned after the attributes so the new text takes them.
                .Text = text
            End With
        Else
            With ReportSettings.EditorHost.textControl1.Selection
                .Bold = CBool(cell.Font.Bold)
                Tolerances.LastBold = cell.Font.Bold
                If cell.Font.Underline = -1 Then
                    .Underline = TXTextControl.FontUnderlineStyle.Single
                Else
                    .Underline = TXTextControl.FontUnderlineStyle.None
                End If
                Tolerances.LastUnderline = cell.Font.Underline
                .ForeColor = cell.Color
                Tolerances.LastColor = cell.Color
                .FontName = cell.Font.FontName
                Tolerances.LastFontName = cell.Font.FontName
                .FontSize = cell.Font.Size * 20
                Tolerances.LastFontSize = cell.Font.Size
                .Text = text
            End With
            ' From now on, only the attributes that differ from the cache are set.
            Tolerances.HasStarted = True
        End If

        If countLine = True Then Tolerances.PageLayout.LineCount += 1
    End Sub
    ''' <summary>
    ''' Writes the heading. When the section type's FirstSectionTitle is 1, it also marks that place
    ''' with a document target and records the target in the bookmarks tree and in PreviousTargets.
    ''' </summary>
    Public Sub InsertSectionField(ByVal sectionId As Long, ByVal heading As String, ByVal title As String, ByVal cell As PlotData.Cell3, ByVal sectionType As PlotData.HeType)

        '11/13/18 - section header
        Call AppendFormattedText(heading, cell, True)

        'Get current time
        Dim currentTime As DateTime = DateTime.Now
        Dim tstr As String = title.Trim

        ''Add document target
        If sectionType.FirstSectionTitle = 1 Then

            ' The current time, to a fraction of a second, is part of the target name, so two
            ' sections with the same title get different target names.
            Dim targetField As New TXTextControl.DocumentTarget(ResourceStrings.GetString(93576) & tstr & currentTime.ToString("o"))
            ' Name holds the plain trimmed title, which is shown in the tree. TargetName keeps the
            ' time-stamped string, which stays unique.
            targetField.Name = tstr
            Dim ip As Integer = ReportSettings.EditorHost.textControl1.InputPosition.TextPosition

            ' The target is added one character before the input position, inside the heading just
            ' written. The position is then put back so that later text follows the heading.
            ReportSettings.EditorHost.textControl1.InputPosition = New TXTextControl.InputPosition(ip - 1)
            ReportSettings.EditorHost.textControl1.DocumentTargets.Add(targetField)

            ReportSettings.EditorHost.textControl1.InputPosition = New TXTextControl.InputPosition(ip)

            Dim node As New TreeNode
            node.Text = targetField.Name
            node.Name = targetField.TargetName
            ' The node's Name holds the unique target name and its Tag holds the target's start
            ' position, so the node can be matched to its place in the text.
            node.Tag = targetField.Start

            ' The node goes under the last top-level node of the bookmarks tree, so that tree must
            ' already have at least one top-level node.
            ReportSettings.EditorHost.GetBookmarksTree.Nodes(ReportSettings.EditorHost.GetBookmarksTree.Nodes.Count - 1).Nodes.Add(node)

            ' The parent is expanded only when it is collapsed.
            If ReportSettings.EditorHost.GetBookmarksTree.Nodes(ReportSettings.EditorHost.GetBookmarksTree.Nodes.Count - 1).IsExpanded = True Then
            Else
                ReportSettings.EditorHost.GetBookmarksTree.Nodes(ReportSettings.EditorHost.GetBookmarksTree.Nodes.Count - 1).Expand()
            End If
            ''Add doc target to the previous targets
            If ReportSettings.EditorHost.PreviousTargets Is Nothing Then
                ' The first target creates a one-element array.
                ReportSettings.EditorHost.PreviousTargets = New String(0) {targetField.TargetName}
            Else
                ' ReDim Preserve grows the array by one and keeps its contents. With two names,
                ' the length becomes 3 and the new name goes in index 2.
                ReDim Preserve ReportSettings.EditorHost.PreviousTargets(ReportSettings.EditorHost.PreviousTargets.Length)
                ReportSettings.EditorHost.PreviousTargets(ReportSettings.EditorHost.PreviousTargets.Length - 1) = targetField.TargetName
            End If
        End If
    End Sub
    ''' <summary>
    ''' Formats one value and writes it with only the style's bold and italics set. Positions 0 and
    ''' 1 take one suffix, and every other position takes another. The last argument to
    ''' AppendFormattedText is True only from position 2 on: for example, position 3 gives True and
    ''' position 1 gives False.
    ''' </summary>
    Public Sub BuildSectionText(ByRef position As Integer, ByRef value As Object, ByRef precision As Integer, ByRef style As PlotData.HeType)

        Dim cell As PlotData.Cell3

        Dim text As String

        Select Case position
            Case 0
                text = ReportPrinter.FormatValue(value, precision) & ResourceStrings.GetString(509388)
            Case 1
                text = ReportPrinter.FormatValue(value, precision) & ResourceStrings.GetString(509388)
            Case Else
                text = ReportPrinter.FormatValue(value, precision) & ResourceStrings.GetString(509393)
        End Select

        cell.Font.Bold = style.Bold
        cell.Font.Italics = style.Italics

        Call ReportPrinter.AppendFormattedText(text, cell, position >= 2)

    End Sub
    ''' <summary>
    ''' Builds a line in the caller's buffer, with the heading and subheading parts written
    ''' underlined. Plain adds a value and a separator and writes nothing. Heading and Subheading
    ''' write the buffer and then empty it, so the next Plain starts a new run.
    ''' </summary>
    Public Sub AppendSegmentWithUnderline(ByVal kind As SegmentKind, ByRef buffer As String, ByRef value As Object, ByRef precision As Integer, ByRef style As PlotData.HeType)

        Select Case kind

            Case ReportPrinter.SegmentKind.Plain

                buffer &= ReportPrinter.FormatValue(value, precision) & ResourceStrings.GetString(171779)

            Case ReportPrinter.SegmentKind.Heading

                Dim headingCell As PlotData.Cell3

                headingCell.Font.Bold = style.Bold
                headingCell.Font.Italics = style.Italics
                headingCell.Font.Underline = style.Underline

                buffer &= ReportPrinter.FormatValue(value, precision) & ResourceStrings.GetString(509393)

                ReportPrinter.ApplyCharacterFormat(buffer, headingCell, True)
                ' Underline is turned off on the control and in the cache together, so
                ' ApplyCharacterFormat's cache still matches the control and later text is not
                ' underlined.
                Tolerances.LastUnderline = 0
                headingCell.Font.Underline = 0
                ReportSettings.EditorHost.textControl1.Selection.Underline = TXTextControl.FontUnderlineStyle.None

                buffer = ""

            Case ReportPrinter.SegmentKind.Subheading
                Dim subheadingCell As PlotData.Cell3

                subheadingCell.Font.Bold = style.Bold
                subheadingCell.Font.Italics = style.Italics
                subheadingCell.Font.Underline = style.Underline

                ' A subheading gets no suffix here. Its separator is written in the next step,
                ' after underline is turned off, so the separator is not underlined.
                buffer &= ReportPrinter.FormatValue(value, precision)

                ' This write and the separator write below both pass False, so neither adds to the
                ' line count.
                ReportPrinter.ApplyCharacterFormat(buffer, subheadingCell, False)

                Tolerances.LastUnderline = 0
                subheadingCell.Font.Underline = 0
                ReportSettings.EditorHost.textControl1.Selection.Underline = TXTextControl.FontUnderlineStyle.None

                ReportPrinter.ApplyCharacterFormat(ResourceStrings.GetString(171779), subheadingCell, False)

                buffer = ""

        End Select

    End Sub
    ''' <summary>
    ''' Works like AppendSegmentWithUnderline but with no underline handling, and writes through
    ''' AppendFormattedText. Heading passes True as the last argument and Subheading passes False,
    ''' and both empty the buffer after writing.
    ''' </summary>
    Public Sub AppendSegment(ByVal kind As SegmentKind, ByRef buffer As String, ByRef value As Object, ByRef precision As Integer, ByRef style As PlotData.HeType)

        Select Case kind

            Case ReportPrinter.SegmentKind.Plain

                buffer &= ReportPrinter.FormatValue(value, precision) & ResourceStrings.GetString(171779)

            Case ReportPrinter.SegmentKind.Heading

                Dim cell As PlotData.Cell3

                cell.Font.Bold = style.Bold
                cell.Font.Italics = style.Italics

                buffer &= ReportPrinter.FormatValue(value, precision) & ResourceStrings.GetString(509393)

                Call ReportPrinter.AppendFormattedText(buffer, cell, True)

                buffer = ""
            Case ReportPrinter.SegmentKind.Subheading
                Dim cell As PlotData.Cell3

                cell.Font.Bold = style.Bold
                cell.Font.Italics = style.Italics

                buffer &= ReportPrinter.FormatValue(value, precision) & ResourceStrings.GetString(171779)

                Call ReportPrinter.AppendFormattedText(buffer, cell, False)

                buffer = ""
        End Select

    End Sub
    ''' <summary>
    ''' Strings are returned unchanged. Empty and Null give an empty string, and so does any value
    ''' that is neither a string nor numeric. Comparisons on value are late-bound, because value is
    ''' typed Object.
    ''' </summary>
    Public Function FormatValue(ByVal value As Object, ByVal precision As Integer) As String

        Select Case VarType(value)

            Case VariantType.String

                Return CType(value, String)

            Case VariantType.Empty, VariantType.Null

                Return ""

            Case Else

                If IsNumeric(value) Then

                    ' -1.7E+308 is treated as the blank marker and gives an empty string.
                    If Not value = -1.7E+308 Then

                        Select Case precision

                            Case 2

                                ' With precision 2, a value below 1.0E+31 is converted to Single
                                ' before formatting, so it keeps only single-precision digits. A
                                ' larger value, such as 1.0E+32, gives the fixed number 9.999E+32
                                ' converted to text.
                                If value < 1.0E+31 Then

                                    Return Format$(CType(value, Single), "")

                                Else

                                    Return 9.999E+32

                                End If

                            Case Else

                                ' Any precision other than 2 formats the value as it is, with an
                                ' empty format string.
                                Return Format$(value, "")

                        End Select

                    Else

                        FormatValue = ""

                    End If

                Else

                    FormatValue = ""

                End If

        End Select

    End Function
    ''' <summary>
    ''' Works like the precision overload, but takes the precision from the cell.
    ''' </summary>
    Public Function FormatValue(ByVal value As Object, ByVal cell As PlotData.Cell3) As String

        Select Case VarType(value)

            Case VariantType.String

                Return CType(value, String)

            Case VariantType.Empty, VariantType.Null

                Return ""

            Case Else

                ' blankValue is never assigned, so it holds 0. A value of zero therefore gives an
                ' empty string here, where the precision overload would format it.
                Dim blankValue As Double
                If IsNumeric(value) Then

                    If Not value = blankValue Then

                        Select Case cell.Precision

                            Case 2

                                If value < 1.0E+31 Then

                                    Return Format$(CType(value, Single), "")

                                Else

                                    Return 9.999E+32

                                End If

                            Case Else

                                Return Format$(value, "")

                        End Select

                    Else

                        Return ""

                    End If

                Else

                    Return ""

                End If

            End Select

    End Function
    ''' <summary>
    ''' Works like the cell overload, but uses formatString when the cell's precision is not 2. With
    ''' precision 2 the format string is ignored, and zero again gives an empty string.
    ''' </summary>
    Public Function FormatValue(ByVal value As Object, ByVal cell As PlotData.Cell3, ByVal formatString As String) As String

        Select Case VarType(value)

            Case VariantType.String

                Return CType(value, String)

            Case VariantType.Empty, VariantType.Null

                Return ""

            Case Else

                Dim blankValue As Double

                If IsNumeric(value) Then

                    If Not value = blankValue Then

                        Select Case cell.Precision

                            Case 2

                                If value < 1.0E+31 Then

                                    Return Format$(CType(value, Single), "")

                                Else

                                    Return 9.999E+32

                                End If

                            Case Else

                            ' formatString is passed straight to Format$.
                            Return Format$(value, formatString)

                    End Select

                    Else

                        Return ""

                    End If

                Else

                    Return ""

                End If

        End Select

    End Function

End Module

Partial Module PlotData

    ''' <summary>
    ''' The format of one value written to the report: its font, its color and the number of
    ''' decimals (Precision) it is shown with.
    ''' </summary>
    <Serializable()> _
    Public Structure Cell3
        Public Font As ChartStructures.FontType
        Public Color As System.Drawing.Color
        Public Precision As Integer
    End Structure

End Module

Partial Module Tolerances

    ''' <summary>The font the report's plain lines are written in.</summary>
    Public DefaultFont As PlotData.Cell3 = NewDefaultFont()

    ''' <summary>
    ''' Only the font name, the size in points and the color are set. Every other field keeps its
    ''' default value, including a Precision of 0, which sends values down FormatValue's non-Single
    ''' path.
    ''' </summary>
    Private Function NewDefaultFont() As PlotData.Cell3
        Dim d As PlotData.Cell3
        d.Font.FontName = "Times New Roman"
        d.Font.Size = 10
        d.Color = System.Drawing.Color.Black
        Return d
    End Function

End Module

Partial Module ReportPrinter

    ''' <summary>One labelled value of WriteLabeledCellGroup: its decimals, color and weight.</summary>
    Public Structure CellSpec
        Public Decimals As Integer
        Public Color As System.Drawing.Color
        Public Bold As Integer
    End Structure

End Module
End Namespace
