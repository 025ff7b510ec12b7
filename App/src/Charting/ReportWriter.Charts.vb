' Writes the report's title block, decides which observations count for a valid comparison, and
' builds two charts with a section heading for each. The two row filters walk the same three cases
' (valid X value, group text match, inclusive row range), and AssignOrderLabels also records the
' matched group text as a label. Both chart builders take Comparables in GroupOrder for positions
' 1 to EndIndex, fill a 1-based matrix, load it into _boxPlot and pass it to
' ConfigurePlotAndShowDialog. Each heading writer checks the same count field and label list that
' its chart passed to that call, and uses the same group-title strings as that chart.
Namespace Charting
Partial Friend NotInheritable Class ReportWriter
    Private Sub BuildTitleSection()
        ' Ruler 1's tabs are applied and kept as the title ruler before the title is printed; the
        ' body cells after it use ruler 13's tabs instead.
        ReportPrinter.ApplyTabsToSelection(Rulers(1), Sheet)
        Sheet.TitleRuler = Rulers(1)
        ' The style grows with ClampedCount, so a ClampedCount of 2 gives style 7.
        ReportSettings.LayoutSettings.ReportStyle = 5 + ClampedCount
        ReportPrinter.PrintReport(Sheet)

        ReportPrinter.ApplyTabsToSelection(Rulers(13), Sheet)

        ' Only slots 1 and 2 are filled and passed on; slot 0 stays unused.
        ReDim CellValues(2)
        CellValues(1) = StringTable2.GetText(1181227)
        ' figure out the adjusted table caption
        CellValues(2) = Options.Name & StringTable2.GetText(1181662)

        ' The heading text goes at position (1,1) and is committed on its own before the two-cell
        ' row is written.
        ReportPrinter.SetPosition(Sheet, 1, 1)
        ReportPrinter.WriteCell(StringTable2.GetText(1186260), 0, Sheet)
        ReportPrinter.Commit(Sheet)

        ReportPrinter.WriteCell(CellValues(1), 0, CellValues(2), 0, Sheet)

        ' The position is reset to (0,0) and Initialized is set, so later code can see the title
        ' block is done.
        ReportPrinter.SetPosition(Sheet, 0, 0)
        Initialized = 1
    End Sub

    Private Function EvaluateRowMatch(ByRef row As Integer,
ByRef section As Integer,
ByRef xValues() As Object,
ByRef xVariable As RegressionTypes.ReportRow,
ByRef dataPointer As String,
ByRef rangeCount As Integer,
ByRef rangeHeadings As String(,),
ByRef rangeValues As Double(,),
ByRef remarks As String,
ByRef extraCount As Integer,
ByRef extraHeadings As String(,),
ByRef extraValues As Double(,),
ByRef sortFlag As Integer,
ByRef firstColumn As RegressionTypes.ReportRow,
ByRef secondColumn As RegressionTypes.ReportRow) As Integer
        Dim rowText As Object
        EvaluateRowMatch = 0

        '  this function is called for each observation
        '    when doing valid comparisons, determines the observations to use
        '   the function value gets set to one upon success
        '   row = row
        '   section = section (column)
        '   xValues() = a vector of the b column holding the independent variable X values
        '   xVariable = variable structure which contains the variable number of the independent variable
        '   rangeCount = # of range values to check
        '   rangeHeadings = matrix holding the column headings for the range values
        '   rangeValues = matrix holding the range values
        '   extraCount = # of additional values requiring valid comparison checking
        '   extraHeadings = matrix holding additional column headings
        '   sortFlag = zero when there is no second column
        '   firstColumn = variable structure of the first column
        '   secondColumn = variable structure of the second column

        Select Case section
            Case 0 '   Valid X values the first column
                ' An X value equal to -1.7E+308 is treated as having no valid value, so the
                ' observation is not used.
                If xValues(xVariable.VarNumber) <> -1.7E+308 Then EvaluateRowMatch = 1

            Case 1 ' group variables
                Dim matchText As Object
                If sortFlag = 0 Then
                    ' The row's first-column value is trimmed and uppercased before comparing, so
                    ' extraHeadings must hold trimmed uppercase text to match.
                    _valueA.VarNo = firstColumn.VarNumber : _valueA.Row = row : _valueA.InternalType = BRAVATRO.Enums._InternalType.TextOrNumeric : rowText = UCase(Trim(CStr(ExportHelpers.GetRowValue(_valueA))))
                    For _cellIndex = 1 To extraCount
                        ' The loop does not stop at a match; a repeated heading just sets the
                        ' result to 1 again.
                        If rowText = extraHeadings(1, _cellIndex) Then EvaluateRowMatch = 1
                    Next _cellIndex
                Else
                    _valueA.VarNo = firstColumn.VarNumber : _valueA.Row = row : _valueA.InternalType = BRAVATRO.Enums._InternalType.TextOrNumeric : rowText = UCase(Trim(CStr(ExportHelpers.GetRowValue(_valueA))))
                    _valueC.VarNo = secondColumn.VarNumber : _valueC.InternalType = BRAVATRO.Enums._InternalType.TextOrNumeric
                    ' Any of the second column's rows 1 to _peakLimit with the same text counts as
                    ' a match, whatever row it is on.
                    For _cellIndex = 1 To _peakLimit
                        _valueC.Row = _cellIndex : matchText = UCase(Trim(CStr(ExportHelpers.GetRowValue(_valueC))))
                        If rowText = matchText Then EvaluateRowMatch = 1
                    Next _cellIndex
                End If
            Case Else '   Range variables
                For _cellIndex = 1 To rangeCount
                    ' When the range's lower value holds the no-value marker, the bounds are read
                    ' from the heading strings instead; CDbl throws if a heading is not numeric.
                    If rangeValues(1, _cellIndex) = -1.7E+308 Then
                        If row >= CDbl(rangeHeadings(1, _cellIndex)) And row <= CDbl(rangeHeadings(2, _cellIndex)) Then EvaluateRowMatch = 1
                    ElseIf row <> -1.7E+308 Then
                        ' The check is inclusive: with bounds 10 and 20, rows 10, 15 and 20 all
                        ' match. The row index itself is compared, not a data value.
                        If row >= rangeValues(1, _cellIndex) And row <= rangeValues(2, _cellIndex) Then EvaluateRowMatch = 1
                    End If
                Next _cellIndex
        End Select

        Return EvaluateRowMatch
    End Function

    Private Function AssignOrderLabels(ByRef row As Integer,
ByRef section As Integer,
ByRef xValues() As Object,
ByRef xVariable As RegressionTypes.ReportRow,
ByRef dataPointer As String,
ByRef rangeCount As Integer,
ByRef rangeHeadings As String(,),
ByRef rangeValues As Double(,),
ByRef remarks As String,
ByRef extraCount As Integer,
ByRef extraHeadings As String(,),
ByRef extraValues As Double(,),
ByRef sortFlag As Integer,
ByRef firstColumn As RegressionTypes.ReportRow,
ByRef secondColumn As RegressionTypes.ReportRow,
ByRef itemIndex As Integer,
ByRef items() As RegressionTypes.CompDataType2) As Integer
        Dim matchText As Object
        Dim rowText As Object
        ' Section numbers are shifted by one from EvaluateRowMatch: 0 never matches, 1 checks X, 2
        ' checks groups, and higher numbers check ranges.
        AssignOrderLabels = 0

        '  this function is called for each observation
        '    when doing valid comparisons, determines the observations to use
        '   the function value gets set to one upon success
        '   a matching group value is stored as the order label of items(itemIndex)

        Select Case section
            Case 0

            Case 1 '   Valid X values
                If xValues(xVariable.VarNumber) <> -1.7E+308 Then AssignOrderLabels = 1

            Case 2 ' group variables
                _valueB.VarNo = firstColumn.VarNumber : _valueB.Row = row : _valueB.InternalType = BRAVATRO.Enums._InternalType.TextOrNumeric : rowText = UCase(Trim(CStr(ExportHelpers.GetRowValue(_valueB))))
                If sortFlag = 0 Then
                    For _cellIndex = 1 To extraCount
                        If rowText = extraHeadings(1, _cellIndex) Then
                            AssignOrderLabels = 1
                            ' Only the first matching heading is used, because of Exit For. Its
                            ' text becomes the item's order label and is also stored in _peakUnits
                            ' at the heading's position.
                            items(itemIndex).OrderLabel = CStr(rowText)
                            _peakUnits(_cellIndex) = CStr(rowText)
                            Exit For
                        End If
                    Next _cellIndex
                Else
                    _valueRecord.VarNo = secondColumn.VarNumber : _valueRecord.InternalType = BRAVATRO.Enums._InternalType.TextOrNumeric
                    ' Here the second column is scanned up to _peakFlag, and the matching position
                    ' indexes _peakUnits.
                    For _cellIndex = 1 To _peakFlag
                        _valueRecord.Row = _cellIndex : matchText = UCase(Trim(CStr(ExportHelpers.GetRowValue(_valueRecord))))
                        If rowText = matchText Then
                            AssignOrderLabels = 1
                            items(itemIndex).OrderLabel = CStr(rowText)
                            _peakUnits(_cellIndex) = CStr(rowText)
                            Exit For
                        End If
                    Next _cellIndex
                End If
            Case Else '   Range variables
                For _cellIndex = 1 To rangeCount
                    If rangeValues(1, _cellIndex) = -1.7E+308 Then
                        ' This is the same inclusive range test as in EvaluateRowMatch; it sets
                        ' the result but no label.
                        If row >= CDbl(rangeHeadings(1, _cellIndex)) And row <= CDbl(rangeHeadings(2, _cellIndex)) Then AssignOrderLabels = 1
                    ElseIf row <> -1.7E+308 Then
                        If row >= rangeValues(1, _cellIndex) And row <= rangeValues(2, _cellIndex) Then AssignOrderLabels = 1
                    End If
                Next _cellIndex
        End Select

        Return AssignOrderLabels
    End Function

    Private Sub BuildBoxPlotData()
        Dim rowLabels As String()
        Dim groupTitle As String
        Dim footnote As String
        ' One cell per comparable per adjustment, so 4 comparables with 3 adjustments gives 12.
        _doubledRowCount = (EndIndex * AdjustmentSlots)

        Dim chartTitle As String = StringTable2.GetText(1186373)
        Dim seriesTitle As String = StringTable2.GetText(1186412)
        Dim axisTitle As String = StringTable2.GetText(1186447)
        ' The group label is added to the title only when there is more than one label to tell
        ' apart.
        If LabelCount > 1 Then
            groupTitle = StringTable2.GetText(1186466) & Groups(ActiveLabelIndex).Label(0)
        Else
            groupTitle = StringTable2.GetText(688920)
        End If
        footnote = ""
        Dim adj As Double(,)
        ' The matrix is 1-based. Row i is the i-th comparable in GroupOrder and column j is
        ' adjustment j; row 0 and column 0 are left empty.
        ReDim adj(EndIndex, AdjustmentSlots)
        For CurrentIndex = 1 To EndIndex
            For AdjustmentPass = 1 To AdjustmentSlots
                adj(CurrentIndex, AdjustmentPass) = Comparables(GroupOrder(CurrentIndex)).Adj(AdjustmentPass)
            Next
        Next
        ReDim rowLabels(EndIndex)
        For CurrentIndex = 1 To EndIndex
            rowLabels(CurrentIndex) = Comparables(GroupOrder(CurrentIndex)).Label(0)
        Next
        Dim columnLabels(AdjustmentSlots) As String
        For AdjustmentPass = 1 To AdjustmentSlots
            columnLabels(AdjustmentPass) = Adjustments(AdjustmentPass).Name
        Next
        ' These indexes pick the ApplicationContexts entries whose first values are passed to the
        ' dialog call.
        _stepCount = 340
        _boxCount = 341

        ' _boxPlot must be filled here before ConfigurePlotAndShowDialog uses it, and
        ' _adjustmentChartFileCount and _labelList are handed over in that call.
        BarChartRenderer.InitTwoFactorData(EndIndex, AdjustmentSlots, adj, rowLabels, columnLabels, chartTitle, seriesTitle, axisTitle, groupTitle, footnote, _boxPlot)

        BarChartRenderer.ConfigurePlotAndShowDialog(50, 0, _doubledRowCount, _boxPlot, _adjustmentChartFileCount, _labelList, ApplicationContexts(_stepCount).Values(0), CInt(ApplicationContexts(_boxCount).Values(0)), _panel, _isClosed)
    End Sub

    Private Sub WriteSectionHeader()

        ' Nothing is written unless _adjustmentChartFileCount is above zero. The title is built the same way as
        ' the box plot group title, so the heading matches the chart.
        If _adjustmentChartFileCount > 0 Then
            Sheet.PictureSizeFlag = 1
            Sheet.FirstSectionTitle = 1
            If LabelCount > 1 Then
                _sectionTitle = StringTable2.GetText(1186466) & Groups(ActiveLabelIndex).Label(0)
            Else
                _sectionTitle = StringTable2.GetText(688920)
            End If

            ' The box plot's count and label list are passed on, together with the shared section
            ' lists and rulers.
            ReportPrinter.WriteSections(_adjustmentChartFileCount, _sectionTitle, "", "", 1, 2, 14, _labelList, _scaleIndex, _itemNames, Rulers, _sectionLists, Sheet)
        End If
    End Sub

    Private Sub BuildSalePriceChart()
        Dim rowLabels As String()
        Dim groupTitle As String
        Dim footnote As String
        ' two columns (x and y) for each point
        _doubledRowCount = ((EndIndex + 1) * 2)

        Dim chartTitle As String = StringTable2.GetText(1186565)
        Dim seriesTitle As String = StringTable2.GetText(1186620)
        Dim axisTitle As String = ""
        If LabelCount > 1 Then
            groupTitle = StringTable2.GetText(1186631) & Groups(ActiveLabelIndex).Label(0)
        Else
            groupTitle = StringTable2.GetText(689048)
        End If
        footnote = ""
        Dim adj As Double(,)
        ' One extra first row is added for the group itself, so EndIndex = 4 gives 5 rows and a
        ' _doubledRowCount of 10.
        ReDim adj(EndIndex + 1, 2)
        adj(1, 1) = 0.0#
        ' The first point has an X of 0 and a Y taken from SummaryStats at SummaryIndex + 1.
        adj(1, 2) = SummaryStats(SummaryIndex + 1)
        For CurrentIndex = 2 To EndIndex + 1
            adj(CurrentIndex, 1) = Comparables(GroupOrder(CurrentIndex - 1)).SalePrice
            ' Each comparable is plotted as its sale price against its value in the last
            ' adjustment slot, index AdjustmentSlots.
            adj(CurrentIndex, 2) = Comparables(GroupOrder(CurrentIndex - 1)).SalePriceAdj(AdjustmentSlots)
        Next

        ReDim rowLabels(EndIndex + 1)
        ' Row 1's label is the active group's label, matching the extra first data row.
        rowLabels(1) = Groups(ActiveLabelIndex).Label(0)
        For CurrentIndex = 2 To EndIndex + 1
            rowLabels(CurrentIndex) = Comparables(GroupOrder(CurrentIndex - 1)).Label(0)
        Next
        Dim columnLabels(2) As String
        columnLabels(1) = StringTable2.GetText(686130)
        columnLabels(2) = StringTable2.GetText(1186718)
        _resultLimit = 343
        _boxIndex = 344

        ' This builder uses the T3Label form of the loader and its own indexes 343 and 344, while
        ' the box plot uses 340 and 341.
        BarChartRenderer.InitTwoFactorDataWithT3Label(EndIndex + 1, 2, adj, rowLabels, columnLabels, chartTitle, seriesTitle, axisTitle, groupTitle, footnote, _boxPlot)

        BarChartRenderer.ConfigurePlotAndShowDialog(50, 0, _doubledRowCount, _boxPlot, _priceChartFileCount, _labelListB, ApplicationContexts(_resultLimit).Values(0), CInt(ApplicationContexts(_boxIndex).Values(0)), _panel, _isClosed)
    End Sub

    Private Sub WriteSalePriceHeader()
        ' Same rule as WriteSectionHeader, but this one uses the sale price chart's _priceChartFileCount
        ' and _labelListB.
        If _priceChartFileCount > 0 Then
            Sheet.PictureSizeFlag = 1
            Sheet.FirstSectionTitle = 1
            If LabelCount > 1 Then
                ' This uses the same text as the sale price chart's group title, so the heading
                ' names the same group.
                _sectionTitle = StringTable2.GetText(1186631) & Groups(ActiveLabelIndex).Label(0)
            Else
                _sectionTitle = StringTable2.GetText(689048)
            End If

            ReportPrinter.WriteSections(_priceChartFileCount, _sectionTitle, "", "", 1, 2, 14, _labelListB, _scaleIndex, _itemNames, Rulers, _sectionLists, Sheet)
        End If
    End Sub
End Class
End Namespace
