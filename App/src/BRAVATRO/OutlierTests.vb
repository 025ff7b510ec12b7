Imports Charting

Namespace BRAVATRO
Public NotInheritable Class OutlierTests

#Region " Instance Field Declarations "

    Private reportIndex As Integer
    Private reportCount As Integer
    Private reportTitle As String
    Private reportSubtitle As String
    Private groupLabel As String
    Private valueLabel As String
    Private outlierData As StatisticalTypes.OutlierType
    Private factors As StatisticalTypes.FactorType()
    Private ErrorMessage As String
    Private panelForm As PanelFrm
    Private groupOfObs As Integer()
    Private alphaLevel As Double
    Private selectedRows As Integer()
    Private rowCount As Integer
    Private Section2 As PlotData.HeType
    Private columnList As Integer()
    Private outputWidth As Integer
    Private decimalPlaces As Integer
    Private testType As Integer
    Private groupCount As Integer
    Private maxSpecialValues As Integer
    Private criticalValue As Double
    Private maxIterations As Integer
    Private variableName As String
    Private currentGroups As Integer
    Private specialRows As Integer
    Private missingCount As Integer
    Private groupTotals As Integer()
    Private startRow As Integer
    Private allRows As Integer
    Private endRow As Integer
    Private numVars As Integer
    Private FieldTable As PlotData.VariableInfo()
    Private groupValues As Object()
    Private groupVarNo As Integer
    Private varNumbers As Integer()
    Private MessageTable As String()
    Private RulerStops As PlotData.RulerType
    Private rulers As PlotData.RulerType()
    Private rulerCount As Integer
    Private sections As PlotData.SectionListType()
    Private sectionCount As Integer
    Private currentSection As Integer
    Private maxOutliers As Integer
    Private hypothesisType As Integer
    Private reportFlags As Integer
    Private plotFlags As Integer
    Private specialValues As Object(,)
    Private significance As Double
    Private cellValue As ValueModule.ValueType
    Private labelOption As Integer
    Private cellValues As ValueModule.ValueType()
    Private headings As String()
    Private footnotes As String()
    Private dataValues As Double()
    Private tolerance As Double
    Private rowValue As Object
    Private pairValues As Object()
    Private resultTable As Double(,)
    Private probabilities As Double()
    Private resultCount As Integer
    Private factors2 As StatisticalTypes.FactorType()

#End Region

#Region " Grubbs Algorithm (GR)  "

    ''' <summary>
    ''' Pools every selected variable into group 1, so the test treats all values as one sample.
    ''' Rows are filtered by ConditionChecker.TryAdvance, and missing cells are skipped.
    ''' </summary>
    Private Sub CollectAllVariables()

        '------------------------------------------------------------------------------------
        '      COLLECTS THE NON-MISSING VALUES OF ALL SELECTED VARIABLES INTO
        '      A SINGLE GROUP FOR THE EXTREME STUDENTIZED DEVIATE TEST.
        '------------------------------------------------------------------------------------

        allRows = ExportHelpers.GetLastDataRow()

        ' The number of values to collect is the number of rows times the number of variables.
        Dim totalCount As Integer
        ' allRows times numVars is an upper bound and must fit in an Integer. Arrays get one extra
        ' slot because filling starts at index 1. NObs ends at or below the bound, so entries past
        ' NObs are unused.
        totalCount = allRows * numVars

        groupTotals = New Integer(1) {}
        groupTotals(1) = 1

        outlierData.NumGroups = 1
        outlierData.NObs = 0
        outlierData.GroupName = New Object(1) {}
        outlierData.GroupName(1) = FormatHelpers.JoinVariableNames(numVars, varNumbers)

        outlierData.Values2 = New Double(totalCount) {}
        outlierData.GroupIndexes = New Integer(totalCount) {}

        Dim value As Double

        For varIndex As Integer = 1 To numVars

            cellValue.VarNo = varNumbers(varIndex)
            cellValue.InternalType = Enums._InternalType.Numeric
            variableName = ExportHelpers.BuildLabel(labelOption, 0.0#, 0, varNumbers(varIndex))   ' Variable Name

            ' A progress note is written every 1000th row, so a 2500-row file gets notes at rows
            ' 1000 and 2000 for each variable.
            For row As Integer = 1 To allRows
                ' Progress
                If row Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    With panelForm
                        RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(row))
                    End With
                End If

                ' Read the row from the file.
                If ConditionChecker.TryAdvance(row) Then

                    cellValue.Row = row
                    rowValue = ExportHelpers.GetRowValue(cellValue)
                    If Not cellValue.IsMissing Then
                        outlierData.NObs = outlierData.NObs + 1
                        ' CDbl relies on the non-missing cell converting to a number, as requested
                        ' with the Numeric type above.
                        value = CDbl(rowValue)
                        outlierData.Values2(outlierData.NObs) = value
                        outlierData.GroupIndexes(outlierData.NObs) = 1
                    End If
                End If
            Next row

            AppHelpers.Tick()

        Next varIndex

    End Sub

    ''' <summary>
    ''' Works like CollectAllVariables, but each variable is its own group. Group numbers run from 1
    ''' to numVars in selection order. Values are stored variable by variable, so each group's
    ''' observations sit together in Values2.
    ''' </summary>
    Private Sub CollectByVariable()

        '------------------------------------------------------------------------------------
        '      COLLECTS THE NON-MISSING VALUES OF EACH SELECTED VARIABLE INTO
        '      ITS OWN GROUP FOR THE EXTREME STUDENTIZED DEVIATE TEST.
        '------------------------------------------------------------------------------------
        Dim value As Double

        allRows = ExportHelpers.GetLastDataRow()

        'The number to collect equals the allrowslength times the number of variables
        Dim totalCount As Integer
        totalCount = allRows * numVars

        groupTotals = New Integer(1) {}
        groupTotals(1) = numVars

        outlierData.NumGroups = numVars
        outlierData.NObs = 0
        outlierData.Values2 = New Double(totalCount) {}
        outlierData.GroupIndexes = New Integer(totalCount) {}
        outlierData.GroupName = New Object(numVars) {}

        For varIndex As Integer = 1 To numVars

            cellValue.VarNo = varNumbers(varIndex)
            cellValue.InternalType = Enums._InternalType.Numeric

            outlierData.GroupName(varIndex) = ExportHelpers.BuildLabel(labelOption, 0.0#, 0, varNumbers(varIndex))   ' Variable Name

            For row As Integer = 1 To allRows

                'progress bar
                If row Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    With panelForm
                        RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(row))
                    End With
                End If

                If ConditionChecker.TryAdvance(row) Then

                    cellValue.Row = row
                    rowValue = ExportHelpers.GetRowValue(cellValue)
                    If Not cellValue.IsMissing Then
                        outlierData.NObs = outlierData.NObs + 1
                        value = CDbl(rowValue)
                        outlierData.Values2(outlierData.NObs) = value
                        outlierData.GroupIndexes(outlierData.NObs) = varIndex
                    End If
                End If
            Next row

            AppHelpers.Tick()

        Next varIndex

    End Sub

#End Region

#Region " Grouped Data "

    ''' <summary>
    ''' cellValues(1) supplies the value and cellValues(2) the group, and a row is used only when
    ''' both are present. Distinct group values are kept in row 1 of specialValues in the order they
    ''' are first seen.
    ''' </summary>
    Private Sub CollectByGroupVariable()
        '--------------------------------------------------------------
        '     COLLECTS THE VALUES OF THE FIRST VARIABLE, GROUPED BY THE
        '        VALUES OF THE SECOND VARIABLE.
        '--------------------------------------------------------------

        pairValues = New Object(2) {}

        maxSpecialValues = 20
        specialRows = 1

        specialValues = New Object(1, maxSpecialValues) {}

        allRows = ExportHelpers.GetLastDataRow()
        outlierData.Values2 = New Double(allRows) {}
        groupOfObs = New Integer(allRows) {}
        groupCount = 0
        groupTotals = New Integer(1) {}
        maxSpecialValues = 20

        outlierData.NObs = 0

        Dim groupNo As Integer
        Dim value As Double

        For i As Integer = 1 To allRows

            If i Mod 1000 = 0 Then
                AppHelpers.Tick()
                With panelForm
                    RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(i))
                End With
            End If

            If ConditionChecker.TryAdvance(i) Then

                cellValues(1).Row = i
                cellValues(2).Row = i

                pairValues(1) = ExportHelpers.GetRowValue(cellValues(1))
                pairValues(2) = ExportHelpers.GetRowValue(cellValues(2))

                missingCount = 0

                If cellValues(1).IsMissing Then
                    missingCount = missingCount + 1
                End If

                If cellValues(2).IsMissing Then
                    missingCount = missingCount + 1
                End If

                ' Use the row only when both variables are present.
                If Not cellValues(1).IsMissing And Not cellValues(2).IsMissing Then

                    outlierData.NObs = outlierData.NObs + 1

                    currentGroups = groupTotals(1)

                    ' Find the group of the second variable's value, adding a new group when it is not found.
                    If currentGroups > 0 Then
                        ' FindGroup returning 0 is treated as a value not seen yet. The comparison
                        ' uses the group variable's DataType.
                        groupNo = RankStatistics.FindValueIndex(pairValues(2), currentGroups, 1, cellValues(2).DataType, specialValues)
                        If groupNo = 0 Then
                            '             this new value is not a member of the group
                            '             therefore insert it as another element of the
                            '             array and make it the value of the current group
                            currentGroups = currentGroups + 1
                            ' The table grows 20 columns at a time. ReDim Preserve may change only
                            ' the last bound, so specialRows must equal the existing first bound
                            ' of 1.
                            If currentGroups > maxSpecialValues Then
                                maxSpecialValues = maxSpecialValues + 20
                                ReDim Preserve specialValues(specialRows, maxSpecialValues)
                            End If
                            specialValues(1, currentGroups) = pairValues(2)
                            groupTotals(1) = currentGroups
                            groupNo = currentGroups
                        End If

                    Else
                        groupNo = 1
                        groupTotals(1) = 1
                        specialValues(1, 1) = pairValues(2)
                    End If

                    ' groupOfObs holds first-seen group numbers, which are renumbered below.
                    groupOfObs(outlierData.NObs) = groupNo
                    value = CDbl(pairValues(1))
                    outlierData.Values2(outlierData.NObs) = value
                End If
            End If
        Next i

        AppHelpers.Tick()

        outlierData.NumGroups = groupTotals(1)

        '--------------------------------------------------------------
        '     RELABEL THE DATA SUCH THAT THE SMALLEST GROUP# IS 1
        '        AND THE LARGEST GROUP# IS THE TOTAL NUMBER OF 
        '        NON-MISSING GROUPS.
        '--------------------------------------------------------------
        Dim groupList(outlierData.NumGroups) As Object

        For j1 As Integer = 1 To outlierData.NumGroups
            groupList(j1) = specialValues(1, j1)
        Next

        Dim groupRanks(outlierData.NumGroups) As Long

        RankUtilities.RankValues(outlierData.NumGroups,
                                 groupList,
                                 groupRanks)
        ' GroupIndexes is sized to NObs here rather than to the row count, and its earlier
        ' contents are replaced.
        ReDim outlierData.GroupIndexes(outlierData.NObs)

        ' Each observation's new group is the rank of its first-seen group. With groupRanks = {2,
        ' 1, 3}, an observation first placed in group 1 becomes group 2.
        For j2 As Integer = 1 To outlierData.NObs
            outlierData.GroupIndexes(j2) = CInt(groupRanks(groupOfObs(j2)))
        Next

        ReDim outlierData.GroupName(outlierData.NumGroups)

        For j3 As Integer = 1 To outlierData.NumGroups
            outlierData.GroupName(CInt(groupRanks(j3))) = groupList(j3)
        Next

    End Sub

#End Region

#Region " Grubbs (A) "

    ''' <summary>
    ''' Grubbs' test for the single most extreme value among X1(1) to X1(N). G is the largest
    ''' distance from the mean, in standard deviations. Its p-value is the upper Student t tail
    ''' times N, doubled for two tails and capped at 1. HypoType must be 0, 1 or 2.
    ''' </summary>
    Public Sub GrubbsCalc(ByVal HypoType As Integer,
                          ByRef N As Integer,
                          ByRef X1() As Double,
                          ByRef X_ESD As Double,
                          ByRef ESD As Double,
                          ByRef ESDProb As Double,
                          ByRef ISDN As Integer)

        '=====================================================================
        '  TEST FOR EXTREME STUDENTIZED DEVIATES WITHIN A DATA SET.
        '=====================================================================
        '     HypoType....0 = BOTH TAILS, 1 = LOWER TAIL, 2 = UPPER TAIL
        '     X1..........DATA VALUES
        '     N...........NUMBER OF OBSERVATIONS IN VARIABLE        
        '     ISDN........INDEX OF THE SUSPECTED OUTLIER
        '     X_ESD.......VALUE OF THE SUSPECTED OUTLIER
        '     ESD.........VALUE OF TEST STATISTIC.
        '     ESDProb.....PROBABILITY OF TEST STATISTIC.
        '- - - - - - - - - - - - - - - - - - - - - 

        ESDProb = 1.0#
        ' ESDProb stays 1 when N < 1, when N = 1, when all values are equal, or when the
        ' denominator below is zero. In the first three cases ISDN, X_ESD and ESD also keep their
        ' incoming values.
        Dim sum As Double = 0.0#
        Dim sumSq As Double = 0.0#
        Dim count As Double = N
        Dim sd As Double = 0.0#
        Dim XBAR As Double

        If N >= 1 Then

            For i As Integer = 1 To N
                sum = sum + X1(i)
            Next

            ' The mean is found first and the squared deviations are summed in a second pass,
            ' which avoids the cancellation of the one-pass sum-of-squares shortcut.
            XBAR = sum / count

            '*-------
            For k As Integer = 1 To N
                Dim deviation As Double
                deviation = X1(k) - XBAR
                sumSq = sumSq + (deviation * deviation)
            Next

            '     FIND STANDARD DEVIATION FROM SAMPLE MEAN.
            If N >= 2 Then sd = Math.Sqrt(Math.Abs(sumSq / (count - 1.0#)))

            If sd > 0.0# Then

                '        FIND THE LARGEST AND SMALLEST VALUES.
                Dim xMin As Double
                Dim xMax As Double
                Dim iMax As Integer
                Dim iMin As Integer

                xMin = X1(1)
                xMax = X1(1)
                iMax = 1
                iMin = 1

                For m As Integer = 1 To N
                    ' Strict comparisons keep the first index when an extreme value is repeated.
                    If X1(m) > xMax Then
                        xMax = X1(m)
                        iMax = m
                    End If
                    If X1(m) < xMin Then
                        xMin = X1(m)
                        iMin = m
                    End If
                Next

                Dim upperDev As Double
                Dim lowerDev As Double

                upperDev = (xMax - XBAR) / sd
                lowerDev = (XBAR - xMin) / sd

                Dim tails As Double

                Select Case HypoType

                    ' Both tails take the larger deviation, and equal deviations go to the
                    ' minimum.
                    Case 0
                        '        Both tails
                        If Math.Abs(upperDev) > Math.Abs(lowerDev) Then
                            ISDN = iMax
                            ESD = upperDev
                            X_ESD = xMax
                        Else
                            ISDN = iMin
                            ESD = Math.Abs(lowerDev)
                            X_ESD = xMin
                        End If

                        tails = 2.0#

                    Case 1
                        '        Lower tail
                        ISDN = iMin
                        ESD = Math.Abs(lowerDev)
                        X_ESD = xMin
                        tails = 1.0#

                    Case 2
                        '        Upper tail
                        ISDN = iMax
                        ESD = upperDev
                        X_ESD = xMax
                        tails = 1.0#

                End Select

                '        CALCULATE CRITICAL VALUES OF TEST STATISTIC
                Dim numerator As Double
                ' Converts G to t with N - 2 degrees of freedom: t² = N(N-2)G² / ((N-1)² - N·G²).
                ' For N = 10 and G = 2 this gives 320 / 41 ≈ 7.80, so t ≈ 2.79 with 8 df.
                numerator = N * (N - 2) * ESD * ESD
                Dim denominator As Double
                denominator = (N - 1) * (N - 1) - N * ESD * ESD
                Dim ratio As Double = 0.0#

                ' G cannot exceed (N-1)/√N, so the denominator reaches zero only at that limit.
                ' For example, it always does so for N = 2 in exact arithmetic, where G = 1/√2.
                If denominator <> 0.0# Then

                    '     COMPUTE PROBABILITY OF TEST STATISTIC (GRUBBS, 1950).
                    ratio = numerator / denominator
                    ' Abs keeps Sqrt defined if rounding leaves the ratio slightly negative.
                    Dim tValue As Double = Math.Sqrt(Math.Abs(ratio))
                    Dim tailProb As Double
                    tailProb = 1.0# - MathHelper2.StudentTCdf(tValue, N - 2)
                    ' Multiplying by N applies a Bonferroni bound over the N candidate points.
                    ESDProb = tailProb * N * tails

                    If ESDProb > 1.0# Then ESDProb = 1.0#

                End If

            End If '     If (sd > 0)
        End If '     If (n >= 1)

    End Sub

#End Region


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold.
    ''' The values are collected by the group variable when one is chosen, else each variable is
    ''' its own group; then each group gets Grubbs' test.
    ''' </summary>
    Friend Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        FieldTable = Records
        panelForm = Frm
        ReadInputs()
        If groupVarNo > 0 Then
            CollectByGroupVariable()
        Else
            CollectByVariable()
        End If
        ' Grubbs' test in each group: the suspected value, G and the index of the value within
        ' its group in row g of resultTable, the p-value in probabilities(g).
        resultCount = outlierData.NumGroups
        ReDim resultTable(resultCount, 3), probabilities(resultCount)
        For g As Integer = 1 To resultCount
            Dim n As Integer = 0
            ReDim dataValues(outlierData.NObs)
            For i As Integer = 1 To outlierData.NObs
                If outlierData.GroupIndexes(i) = g Then n = n + 1 : dataValues(n) = outlierData.Values2(i)
            Next
            Dim index As Integer
            GrubbsCalc(hypothesisType, n, dataValues, resultTable(g, 1), resultTable(g, 2), probabilities(g), index)
            resultTable(g, 3) = index
        Next
        WriteReport()
    End Sub

    ''' <summary>
    ''' Reads the variables from the panel's records as layout 311 (DialogLayouts.BuildPage) places
    ''' them: the variables in record 3 (the first multi-variable box), the group variable in record
    ''' 4 and the variable whose values it groups in record 5 (the single-variable boxes that
    ''' layouts 316 and 317 pair in the same way).
    ''' </summary>
    Private Sub ReadInputs()
        ParserHelpers.ParseIndexList(0, FieldTable(3).Values(0), ReportSettings.SortColumnIndex, numVars, varNumbers, True)
        groupVarNo = ParserHelpers.ParseVariable(0, FieldTable(4).Values(0))
        If groupVarNo > 0 Then
            ReDim cellValues(2)
            cellValues(1).VarNo = ParserHelpers.ParseVariable(0, FieldTable(5).Values(0))
            cellValues(1).InternalType = Enums._InternalType.Numeric
            cellValues(2).VarNo = groupVarNo
            cellValues(2).InternalType = Enums._InternalType.Text
            cellValues(2).DataType = ExportHelpers.GetFieldValue(ImportSettings.VariableField.ColumnSpan, groupVarNo)
        End If
    End Sub

    ''' <summary>
    ''' One row per group under the procedure's title: the group, the suspected value, G, its
    ''' p-value and the value's place in the group.
    ''' </summary>
    Private Sub WriteReport()
        ReDim rulers(2)
        Section2.PageTitle.Title = StringTable2.GetText(548061) : Section2.FirstTopTitle = 1
        Section2.TitleRuler = rulers(1)
        ReportPrinter.PrintReport(Section2)
        ReportPrinter.SetTabStops(rulers(2), 5, 0.5, 2.5, 3.7, 4.9, 6.1, 0, 0, 0, 0, 0, 0, 0, 0, 0)
        ReportPrinter.ApplyTabsToSelection(rulers(2), Section2)
        For g As Integer = 1 To resultCount
            ReportPrinter.WriteCell(outlierData.GroupName(g), 0, resultTable(g, 1), 0, FormatHelpers.FormatNumber(resultTable(g, 2), "0.0000"), 0, FormatHelpers.FormatNumber(probabilities(g), "0.0000"), 0, resultTable(g, 3), 0, Section2)
        Next
        ReportPrinter.Commit(Section2)
    End Sub
End Class
End Namespace
