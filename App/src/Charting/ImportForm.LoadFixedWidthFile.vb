Namespace Charting
Partial Friend NotInheritable Class ImportForm
    Inherits Form

    Private Sub LoadFixedWidthFile()

        'read the variable names from one portion of the file, build pointer list
        'that contains locations within lines of the file for the requested
        'start of a variable and length of the variable

        Dim lineNum As Integer, delimIndex As Integer, lineText As String, startLevel As Integer, endLevel As Integer, skipRow As Integer
        Dim linesFound As Integer, varCount As Integer, varWidth As Integer, skipLine As Integer, delimiter As String, levelPos As Integer
        Dim varIndex As Integer, obsLine As Integer, maxVars As Integer, fieldNum As Integer, varNum As Integer
        Dim lineTotal As Integer, fieldCount As Integer, varInLine As Integer, startPos As Integer, fieldIndex As Integer, varCounter As Integer

        Try

            _dataReader.Open(FileHelpers.StorageFormat.Text, _filePath, False)

            lineText = UCase(ImportInfo.FixedTextFileFormat)
            _encodingName = lineText
            FormatHelpers.CleanText(lineText, StringTable2.GetText(50052))

            Dim lines() As String

            ReDim lines(1)

            lineTotal = LineParser.GetColumnCount(lineText, StringTable2.GetText(175667), lines)
            If lineTotal = 0 Or Len(lineText) = 0 Then
                HasError = True

                Cursor.Current = Cursors.Default

                Dim formatResult As Microsoft.VisualBasic.MsgBoxResult = MsgBox(StringTable2.GetText(283947), MsgBoxStyle.OkOnly)

                Exit Sub

            End If

            linesFound = lineTotal
            ' The layout must describe exactly as many lines as one observation spans.
            If ImportInfo.LinesPerObs <> linesFound Then
                Cursor.Current = Cursors.Default

                Dim linesResult As Microsoft.VisualBasic.MsgBoxResult = MsgBox(ReportSettings.Messages(473) & StringTable2.GetText(175664) & ReportSettings.Messages(474), MsgBoxStyle.OkOnly)

                HasError = True
                Exit Sub

            Else

                maxVars = 1
                ' Each entry holds the number of variables on that line of an observation. Index 0
                ' stays zero.
                ReDim _columnWidths(ImportInfo.LinesPerObs)

            End If

            ReDim _columnBreaks(ImportInfo.LinesPerObs, maxVars)
            ReDim _fieldLengths(ImportInfo.LinesPerObs, maxVars)

            '--Loop to read the varnames from one Observation
            Dim fields() As String

            ReDim fields(1)

            _columnCount = 0

            For lineNum = 1 To ImportInfo.LinesPerObs

                'Count the total number of variables in one Observation--may be
                'multiple variables per Line if ",Line Length" > 0 and NoDelimChar <> NoDelimAlpha
                fieldCount = LineParser.GetColumnCount(lines(lineNum), StringTable2.GetText(37146), fields)
                varInLine = 0
                ' Start columns are 1-based for Mid and restart on each line of an observation.
                startPos = 1
                For fieldIndex = 1 To fieldCount
                    lineText = fields(fieldIndex)

                    varCount = 0

                    varWidth = 0
                    For delimIndex = 1 To 3
                        If InStr(lineText, Mid(StringTable2.GetText(284030), delimIndex, 1)) > 0 Then
                            delimiter = Mid(StringTable2.GetText(284030), delimIndex, 1)
                            startLevel = 1 : endLevel = 999
                            ParserHelpers.ParseLevelSpec(lineText, delimiter, startLevel, endLevel, varCount, varWidth, levelPos)
                            Exit For

                        End If
                    Next
                    ' A delimiter with no count or width is treated as no delimiter. When no
                    ' delimiter character occurs at all, the loop above ends with delimIndex at 4.
                    ' Both cases fall to Case Else and stop the load.
                    If varCount + varWidth = 0 Then delimIndex = 0

                    Select Case delimIndex
                        '  Case 1 - no delimeter but ",Line length"= not blank
                        '           Assume variables are contigous, with length = Line Length
                        '           number of vars is number of characters in Line / LineLength
                        Case 1
                            _columnWidths(lineNum) = _columnWidths(lineNum) + varCount

                            If _columnWidths(lineNum) > maxVars Then

                                maxVars = _columnWidths(lineNum)
                                ' ReDim Preserve can only grow the last dimension, which is why
                                ' the variable index is the second subscript of both arrays.
                                ReDim Preserve _columnBreaks(ImportInfo.LinesPerObs, maxVars)
                                ReDim Preserve _fieldLengths(ImportInfo.LinesPerObs, maxVars)

                            End If
                            ' With varCount 3 and varWidth 4 starting at column 1, the variables
                            ' start at columns 1, 5 and 9.
                            For varIndex = 1 To varCount

                                varInLine = varInLine + 1
                                _columnBreaks(lineNum, varInLine) = startPos
                                _fieldLengths(lineNum, varInLine) = varWidth
                                startPos = startPos + varWidth
                                _columnCount = _columnCount + 1

                            Next

                            'Delimeters found
                        Case 2
                            ' Sets an absolute start column for the next variables instead of
                            ' advancing.
                            startPos = varWidth

                        Case 3
                            ' Skips varCount fields of varWidth characters without defining
                            ' variables; 2 by 5 moves 10 columns.
                            startPos = startPos + varCount * varWidth

                        Case Else

                            Cursor.Current = Cursors.Default

                            Dim delimResult As Microsoft.VisualBasic.MsgBoxResult = MsgBox(ReportSettings.Messages(472), MsgBoxStyle.OkOnly)

                            HasError = True
                            Exit Sub

                    End Select
                Next
            Next

            '-----Create string arrays with correct number of rows
            If _columnCount < 1 Then HasError = True
            If HasError Then Exit Sub

            If ImportInfo.VarNamesRow > 1 Then
                ' Skips whole observations before the names row; VarNamesRow 1 needs no skipping.
                For skipRow = 1 To ImportInfo.VarNamesRow - 1
                    For skipLine = 1 To ImportInfo.LinesPerObs

                        _dataReader.ReadLine(lineText)
                    Next
                Next
            End If

            ' Index 0 is unused; variables are numbered 1 to _columnCount.
            ReDim _variables(_columnCount)
            ' VarNamesRow 0 means the file has no names row, so names are built from the variable
            ' number.
            If ImportInfo.VarNamesRow = 0 Then
                For varNum = 1 To _columnCount
                    _variables(varNum).Name = StringTable2.GetText(2584) & CStr(varNum)
                Next
            Else

                '-----Read the Observation that holds the variable names
                varCounter = 0

                For obsLine = 1 To ImportInfo.LinesPerObs
                    _dataReader.ReadLine(lineText)
                    ' varCounter runs across all lines of the observation, so names follow the
                    ' order in which _columnCount counted the variables.
                    For fieldNum = 1 To _columnWidths(obsLine)
                        varCounter = varCounter + 1
                        _variables(varCounter).Name = Trim(Mid(lineText, _columnBreaks(obsLine, fieldNum), _fieldLengths(obsLine, fieldNum)))
                    Next
                Next
            End If

        Catch loadError As Exception
            Cursor.Current = Cursors.Default

            Dim errorResult As Microsoft.VisualBasic.MsgBoxResult = MsgBox(ReportSettings.Messages(484) & StringTable2.GetText(175664) & Format(Err.Number) & StringTable2.GetText(50052) & ErrorToString(Err.Number), MsgBoxStyle.OkOnly)

            HasError = True

        Finally

            _dataReader.Close()

        End Try

    End Sub
    Private Sub ImportData(ByVal preview As Boolean)

        'read the file using the pointer list that contains locations within
        'lines of the file for the requested start of a variable and
        'length of the variable

        Dim lineText As String
        Dim skipRow As Integer, skipLine As Integer, lineNum As Integer, fieldNum As Integer, varNum As Integer

        Try


            If (Not preview) Then

                'Re-Read the entire file and import only those variables ImportVar
                AppContext.ChartFormFactory.ActiveForm.FpSpread1.ResumeLayout()
                AppHelpers.Tick()
                AppContext.ChartFormFactory.ActiveForm.FpSpread1.SuspendLayout()

                _dataReader.Open(FileHelpers.StorageFormat.Text, _filePath, False)
                Cursor.Current = Cursors.WaitCursor

                Dim varIndex As Integer, obsCount As Integer

                ' Skips every observation up to and including the names row; with VarNamesRow 0
                ' nothing is skipped.
                For skipRow = 1 To ImportInfo.VarNamesRow
                    For skipLine = 1 To ImportInfo.LinesPerObs
                        _dataReader.ReadLine(lineText)
                    Next
                Next

                'Re-Read the entire file
                'Loop until as many Observations as possible are read
                'Obs are stored in columns, variables in rows
                obsCount = 0      'count of number of obs read
                AppContext.ChartFormFactory.ActiveForm.EnsureColumnCount(_columnCount, 256)
                ' The body runs at least once, since the end-of-file test is at the bottom.
                Do
                    obsCount = obsCount + 1
                    AppContext.ChartFormFactory.ActiveForm.EnsureRowCount(obsCount, 1000)
                    ' The status is updated only every 20 observations.
                    If obsCount Mod 20 = 0 Then ShowStatus(_statusPrefix & StringTable2.GetText(283912) & CStr(obsCount))

                    varIndex = 1
                    varNum = 0

                    For lineNum = 1 To ImportInfo.LinesPerObs

                        _dataReader.ReadLine(lineText)
                        For fieldNum = 1 To _columnWidths(lineNum)
                            ' varNum counts the variables across all lines of the observation.
                            varNum = varNum + 1
                            If ImportInfo.ImportVar.Contains(varNum) Then
                                ' The spreadsheet column is the variable's position in ImportVar,
                                ' not its number in the file, so only the chosen variables take
                                ' columns.
                                varIndex = System.Array.IndexOf(ImportInfo.ImportVar, varNum)
                                ExportHelpers.SetCellValue(Trim(Mid(lineText, _columnBreaks(lineNum, fieldNum), _fieldLengths(lineNum, fieldNum))), obsCount, varIndex)

                            End If
                        Next

                        ' At end of file the remaining lines of this observation are not read, and
                        ' cells already written for it stay.
                        If _dataReader.EndOfFile() Then Exit For

                    Next

                Loop Until _dataReader.EndOfFile()
                ReDim _variables(1)

            Else

                _dataReader.Open(FileHelpers.StorageFormat.Text, _filePath, False)

                'Read the first 50 Obs
                ReDim _cellData(MaxPreviewRows, _columnCount)

                For skipRow = 1 To ImportInfo.VarNamesRow
                    For skipLine = 1 To ImportInfo.LinesPerObs
                        _dataReader.ReadLine(lineText)

                    Next
                Next

                Dim obsCount As Integer, varIndex As Integer

                'Read the selected variables and initial 50 or fewer observations
                obsCount = 0
                Do
                    obsCount = obsCount + 1
                    ' The preview keeps every variable, and varIndex carries across the lines of
                    ' one observation.
                    varIndex = 1

                    For lineNum = 1 To ImportInfo.LinesPerObs

                        _dataReader.ReadLine(lineText)
                        For fieldNum = 1 To _columnWidths(lineNum)
                            _cellData(obsCount, varIndex) = Trim(Mid(lineText, _columnBreaks(lineNum, fieldNum), _fieldLengths(lineNum, fieldNum)))
                            varIndex = varIndex + 1
                        Next

                        If _dataReader.EndOfFile() Then Exit For

                    Next

                Loop Until _dataReader.EndOfFile() Or obsCount = MaxPreviewRows

                ' This is the number of observations held in _cellData.
                _dataRows = obsCount

            End If

        Catch importError As Exception

            Cursor.Current = Cursors.Default
            Dim errorResult As Microsoft.VisualBasic.MsgBoxResult = MsgBox(ReportSettings.Messages(484) & StringTable2.GetText(175664) & Format(Err.Number) & ErrorToString(Err.Number), MsgBoxStyle.OkOnly)

            HasError = True

        End Try

        _dataReader.Close()

    End Sub
    Private Sub HighlightCurrentRow()

        'This subroutine scans the Data File instructions and selects the part of the text to be "Long"
        'changes the font color of the starting line number and the remaining
        'lines of the Long obs to red

        'First set all text to Black
        Me.DataFileTextBox.SelectAll()
        Me.DataFileTextBox.SelectionColor = Me.DataFileTextBox.ForeColor

        If ImportInfo.VarNamesRow > 0 Then

            Dim firstLine As Integer, lastLine As Integer, startChar As Integer, endChar As Integer, selLength As Integer

            '--Find the location of the last select Line in the FormattedText
            firstLine = ImportInfo.LinesPerObs * (ImportInfo.VarNamesRow - 1) + 1
            lastLine = firstLine + ImportInfo.LinesPerObs - 1

            ' When the last line read falls inside the header block, the red part is lengthened by
            ' GetLineOffset(_linesRead).
            If lastLine >= _linesRead And firstLine <= _linesRead Then

                'Last part selected fell on the last page displayed
                startChar = GetCharIndexFromLineColumn(firstLine, 0)
                endChar = GetCharIndexFromLineColumn(lastLine + 1, 0)
                selLength = endChar - startChar + GetLineOffset(_linesRead)
                'Lines Formatted for the last page displayed
            Else

                startChar = GetCharIndexFromLineColumn(firstLine, 0)
                endChar = GetCharIndexFromLineColumn(lastLine + 1, 0)
                'Obs Wasn't formatted for last page displayed
                selLength = endChar - startChar

            End If

            'Set the text between the count = startChar and selLength to red
            Me.DataFileTextBox.SelectionStart = startChar
            Me.DataFileTextBox.SelectionLength = selLength
            Me.DataFileTextBox.SelectionColor = Drawing.Color.Red

            If ImportInfo.VarNamesRow > 1 Then

                'If possible highlight the first obs in light gray
                If firstLine <= _linesRead Then
                    'start of Long Line occured on last page displayed 
                    'Long Line section starts after title line on last page displayed
                    Me.DataFileTextBox.SelectionStart = 0
                    ' A length up to the start of the header block grays every line before it.
                    Me.DataFileTextBox.SelectionLength = GetCharIndexFromLineColumn(firstLine, 0)
                Else
                    'Long Line section extends past last page displayed
                    'Select all text on the last page for light gray
                    Me.DataFileTextBox.SelectAll()
                End If

                Me.DataFileTextBox.SelectionColor = Drawing.Color.LightGray
            End If

        End If


    End Sub
    Private Sub DrawLineNumbers(ByRef target As Drawing.Graphics)

        'This routine approximates the graphics object of the Formatted text
        'And displays the line numbers to the left. But it does not move
        'With scroll bars
        Dim firstLine As Integer, firstChar As Integer, firstY As Integer, labelY As Single, lineNum As Integer, drawError As Exception, rtb As RichTextBox, startPoint As Point, lineHeight As Single

        rtb = Me.DataFileTextBox

        Try

            ' The height of one line is taken from the first two lines. If it cannot be measured,
            ' nothing is drawn.
            lineHeight = rtb.GetPositionFromCharIndex(rtb.GetFirstCharIndexFromLine(2)).Y - rtb.GetPositionFromCharIndex(rtb.GetFirstCharIndexFromLine(1)).Y

        Catch drawError

            Exit Sub

        End Try
        ' A zero or negative height would not move labelY down.
        If lineHeight <= 0 Then Exit Sub

        'Get the RTB starting location
        'Offset of 1/3 first line avoids clipping starting line
        startPoint = New System.Drawing.Point(0, CInt(target.VisibleClipBounds.Y + lineHeight / 3))
        firstChar = rtb.GetCharIndexFromPosition(startPoint)
        firstLine = rtb.GetLineFromCharIndex(firstChar)
        startPoint = rtb.GetPositionFromCharIndex(firstChar)  'Will give top left corner of lines
        firstY = startPoint.Y

        '----Draws the line numbers
        target.Clear(Me.LineNumberPanel.BackColor)
        lineNum = firstLine
        ' Drawing stops at the bottom of the visible area or after _lastLineIndex.
        Do While labelY < target.VisibleClipBounds.Y + target.VisibleClipBounds.Height And lineNum <= _lastLineIndex
            ' Each number is drawn one line above the line whose index it is, so every visible
            ' line shows its 1-based number. labelY starts at 0 and the loop test checks the
            ' previous label's position.
            labelY = firstY + (lineNum - firstLine - 1) * lineHeight

            ' Numbers are right-aligned against the right edge of LineNumberPicture.
            target.DrawString(lineNum.ToString, rtb.Font, Brushes.DarkBlue, Me.LineNumberPicture.Width - target.MeasureString(lineNum.ToString, rtb.Font).Width, labelY)
            lineNum = lineNum + 1

        Loop

        rtb = Nothing

    End Sub

    Private Function GetCharIndexFromLineColumn(ByVal lineNumber As Integer, ByVal column As Integer) As Integer
        'returns the location within the current text box of the character at
        'line lineNumber and column within the line

        Dim lineStart As Integer, linePos As Integer, lineCount As Integer

        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder(Me.DataFileTextBox.Text)
        Dim charCount As Integer = sb.Length

        For charPos As Integer = 0 To charCount - 1
            Dim ch As Char = sb(charPos)
            If lineCount = lineNumber - 1 AndAlso linePos = column Then
                Exit For
            End If

            'All that is needed to do here is keep count of the
            'positions before the portion of text that wanted to be keyed in
            'Therefore not concerned with special key combos here
            If Not ch.Equals(CChar(vbLf)) Then
                linePos = linePos + 1
            Else
                lineStart = lineStart + linePos + 1
                lineCount = lineCount + 1
                linePos = 0
            End If

        Next

        ' If the text has fewer lines, the loop runs out and the start of the text after the last
        ' line feed is returned. column is never checked against the line length.
        Return lineStart + column
    End Function

End Class
End Namespace
