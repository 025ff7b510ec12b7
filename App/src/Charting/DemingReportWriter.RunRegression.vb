' Fits a Deming regression, linear or power, for each level of an optional grouping variable, and
' writes progress to the panel's notes box. The work runs in order: it sets up the Y, X and
' grouping value descriptors, makes one pass over the rows to find the group levels, and makes a
' second pass that stores each usable observation in its group's arrays and running sums. Each
' group with data is then fitted and given standard errors and statistics through
' DemingCalculator. Failures set _errorMessage and return at once, so callers must check it after
' the call.
Namespace Charting
    Partial Friend NotInheritable Class DemingReportWriter

        ''' <summary>
        ''' Both row loops share _firstRow and _lastRow, and only rows that
        ''' ConditionChecker.TryAdvance accepts are used. Results are left in _regression.Group and
        ''' its counters.
        ''' </summary>
        Private Sub RunRegression()
            Call RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(713487))

            _firstRow = 1

            'determine the rows to process
            _lastDataRow = ExportHelpers.GetLastDataRow()
            ' The range starts at row 1 and ends at the last data row, so it covers the whole data
            ' sheet.
            _lastRow = _lastDataRow

            ' Slot 0 of each descriptor array goes unused: the loops below start at index 1.
            Dim Y(_regression.NumYVars) As ValueModule.ValueType
            Dim X(_regression.NumXVars) As ValueModule.ValueType
            Dim G(_regression.NumGroupingVars) As ValueModule.ValueType

            Dim groupValues(0) As Object
            Dim xValues(0) As Object
            Dim yValues(0) As Object
            Dim Yflag As Integer
            Dim Xflag As Integer
            Dim gFlag As Integer
            Dim NumVars As Integer
            Dim Gnum As Integer
            Dim Output As String
            Dim sy As Double
            Dim sx As Double
            Dim n As Double

            'set up Y variables
            NumVars = 0
            ' With MultVariables only the first Y variable is set up. With OneVariable every Y
            ' variable is set up and their display names are joined with separator text into
            ' YVarName.
            Select Case _regression.Y_InputType
            Case DemingModel.InputKind.MultVariables
                Y(1).VarNo = _regression.YVars(1).Var.VarNo
                Y(1).InternalType = BRAVATRO.Enums._InternalType.Numeric
                Y(1).DataType = _regression.YVars(1).Var.DataType
                YVarName = StorageHelper.GetVariableDisplayName(_regression.YVars(1), VariableLabelCount, 0)
                ' NumVars is built from each VarNo and then sizes the value buffers, which are
                ' indexed directly by VarNo further down.
                NumVars = MathHelper.AddVarNo(NumVars, Y(1).VarNo)
            Case DemingModel.InputKind.OneVariable
                YVarName = ""
                For i As Integer = 1 To _regression.NumYVars
                    Y(i).VarNo = _regression.YVars(i).Var.VarNo
                    Y(i).InternalType = BRAVATRO.Enums._InternalType.Numeric
                    Y(i).DataType = _regression.YVars(i).Var.DataType
                    YVarName = YVarName & StorageHelper.GetVariableDisplayName(_regression.YVars(i), VariableLabelCount, 0)
                    If i < _regression.NumYVars Then YVarName = YVarName & StringTable2.GetText(37146)
                    NumVars = MathHelper.AddVarNo(NumVars, Y(i).VarNo)
                Next
            End Select

            'set up X variables
            Select Case _regression.X_InputType
            Case DemingModel.InputKind.MultVariables
                X(1).VarNo = _regression.XVars(1).Var.VarNo
                X(1).InternalType = BRAVATRO.Enums._InternalType.Numeric
                X(1).DataType = _regression.XVars(1).Var.DataType
                XVarName = StorageHelper.GetVariableDisplayName(_regression.XVars(1), VariableLabelCount, 0)
                NumVars = MathHelper.AddVarNo(NumVars, X(1).VarNo)
            Case DemingModel.InputKind.OneVariable
                XVarName = ""
                For i As Integer = 1 To _regression.NumXVars
                    X(i).VarNo = _regression.XVars(i).Var.VarNo
                    X(i).InternalType = BRAVATRO.Enums._InternalType.Numeric
                    X(i).DataType = _regression.XVars(i).Var.DataType
                    XVarName = XVarName & StorageHelper.GetVariableDisplayName(_regression.XVars(i), VariableLabelCount, 0)
                    If i < _regression.NumXVars Then XVarName = XVarName & StringTable2.GetText(37146)
                    NumVars = MathHelper.AddVarNo(NumVars, X(i).VarNo)
                Next
            End Select

            ' Only a single grouping variable is supported; any other count takes the single-group
            ' path below.
            If _regression.NumGroupingVars = 1 Then 'set up grouping variable
                G(1).VarNo = _regression.GroupingVars(1).Var.VarNo
                G(1).InternalType = BRAVATRO.Enums._InternalType.TextOrNumeric
                G(1).DataType = _regression.GroupingVars(1).Var.DataType
                _groupSeparator = StorageHelper.GetVariableDisplayName(_regression.GroupingVars(1), VariableLabelCount, 0)
                NumVars = MathHelper.AddVarNo(NumVars, G(1).VarNo)
            End If

            ReDim yValues(NumVars)
            ReDim xValues(NumVars)

            'determine number of groups
            If _regression.NumGroupingVars = 1 Then
                ReDim groupValues(NumVars)
                ' The level table starts with room for 20 levels and is filled by
                ' MergeFactorValues.
                Dim L_aryNumLevels As Integer = 20
                Dim L_aryLevelsStr(_regression.NumGroupingVars, L_aryNumLevels) As Object
                Dim L_aryNumEachLevel(1) As Integer
                Dim L_aryData(0, 0) As Object
                For Row1 As Integer = _firstRow To _lastRow
                    If Row1 Mod 100 = 0 Then
                        Call AppHelpers.DoEvents()
                        Call RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(885436) & Row1)
                    End If
                    ' This first pass only collects the distinct grouping values. Its
                    ' NumRowsProcessed and MissingCount are reset before the data pass, so only
                    ' the second pass's counts last.
                    If ConditionChecker.TryAdvance(Row1) Then
                        'get grouping levels
                        _regression.NumRowsProcessed = _regression.NumRowsProcessed + 1
                        ' The xValues buffer is borrowed here to hold the grouping value. A
                        ' nonzero gFlag marks the row as missing its grouping value.
                        Call ExportHelpers.ApplyRowValues(Row1, 1, G, xValues, gFlag)
                        If gFlag = 0 Then
                            Call RankStatistics.MergeFactorValues(1, L_aryNumLevels, _regression.GroupingVars, L_aryNumEachLevel, xValues, L_aryLevelsStr)
                        Else
                            _regression.MissingCount = _regression.MissingCount + 1
                        End If
                    End If
                Next Row1

                ' Slot 1 of L_aryNumEachLevel ends up holding the number of distinct levels found.
                _regression.NumGroupingLevels = L_aryNumEachLevel(1)

                Call GroupBuilder.AssignLevels(_regression.NumGroupingLevels, _regression.GroupingVars(1), VariableLabelCount, L_aryLevelsStr, _regression.GroupingLevels, _regression.GroupingLabels, L_aryData)
                ' The temporary level tables are shrunk once GroupingLevels and GroupingLabels
                ' have been filled.
                ReDim L_aryLevelsStr(0, 0)
                ReDim L_aryData(0, 0)

            Else
                'SINGLE GROUP
                _regression.NumGroupingLevels = 1
                ' A single group gets one level, whose level text and label both come from the
                ' same string entry.
                ReDim _regression.GroupingLevels(_regression.NumGroupingLevels)
                ReDim _regression.GroupingLabels(_regression.NumGroupingLevels)
                _regression.GroupingLevels(1) = StringTable2.GetText(28068)
                _regression.GroupingLabels(1) = StringTable2.GetText(28068)
            End If

            ReDim _regression.Group(_regression.NumGroupingLevels)

            For Gnum = 1 To _regression.NumGroupingLevels
                ' Each group is sized against _lastRow, so even a group that receives every row
                ' has room for it.
                _regression.Group(Gnum).SetupGroupSums(_lastRow, _regression.NumYVars, _regression.NumXVars)
            Next Gnum

            'GET GROUP DATA
            _regression.NumRowsProcessed = 0
            _regression.MissingCount = 0

            For Row As Integer = _firstRow To _lastRow
                ' This counter goes up before the row filter, so it counts every row in the range
                ' and not only the accepted ones.
                _regression.NumRowsProcessed = _regression.NumRowsProcessed + 1
                If Row Mod 100 = 0 Then
                    Call AppHelpers.DoEvents()
                    Call RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(885483) & Row)
                End If
                If ConditionChecker.TryAdvance(Row) Then
                    'GET DATA
                    'get grouping levels
                    Call ExportHelpers.ApplyRowValues(Row, _regression.NumGroupingVars, G, groupValues, gFlag)
                    ' The flags appear to count missing values. A row is kept when at least one Y
                    ' and one X are present and the grouping value is present. A partly missing
                    ' row is kept but also added to MissingCount.
                    Call ExportHelpers.ApplyRowValues(Row, _regression.NumYVars, Y, yValues, Yflag)
                    Call ExportHelpers.ApplyRowValues(Row, _regression.NumXVars, X, xValues, Xflag)

                    'process observation
                    If Yflag < _regression.NumYVars And Xflag < _regression.NumXVars And gFlag = 0 Then 'not all missing
                        If Yflag > 0 Or Xflag > 0 Then
                            'variable(s) missing
                            _regression.MissingCount = _regression.MissingCount + 1
                        End If

                        ' With several levels, the row's grouping value is matched against
                        ' GroupingLevels to get Gnum. Otherwise everything goes into group 1.
                        If _regression.NumGroupingLevels > 1 Then
                            'get group level
                            Call ModelFitter.AddUniqueValue(groupValues(_regression.GroupingVars(1).Var.VarNo), _regression.GroupingVars(1).Var.DataType, _regression.NumGroupingLevels, _regression.GroupingLevels, Gnum)
                        Else
                            Gnum = 1
                        End If

                        'UPDATE VALUES FOR CURRENT OBSERVATION
                        With _regression.Group(Gnum)
                            .N = .N + 1
                            ' Every observation has weight 1, so SumWeights always equals N.
                            .Weights(.N) = 1 'weight
                            .SumWeights = .SumWeights + .Weights(.N) 'sum weights
                            .Row(.N) = Row

                            ' With MultVariables, YData is the single Y value. With OneVariable it
                            ' is the mean of the non-missing Y values, where -1.7E+308 marks a
                            ' missing value. For example, the values 4, missing and 6 give sy = 10
                            ' and n = 2, so YData = 5.
                            Select Case _regression.Y_InputType
                            Case DemingModel.InputKind.MultVariables
                                .YData(.N) = yValues(Y(1).VarNo)
                                .SumY = .SumY + .YData(.N)
                            Case DemingModel.InputKind.OneVariable 'USE MEANS OF Y's
                                sy = 0
                                n = 0
                                For i As Integer = 1 To _regression.NumYVars
                                    .Y(i, .N) = yValues(Y(i).VarNo)
                                    If yValues(Y(i).VarNo) <> -1.7E+308 Then
                                        sy = sy + .Y(i, .N)
                                        n = n + 1
                                    End If
                                Next i
                                ' If every value were missing, YData would stay unset and SumY
                                ' unchanged, even though N was already increased.
                                If (n > 0) Then
                                    .YData(.N) = sy / n
                                    .SumY = .SumY + .YData(.N)
                                End If
                            End Select


                            Select Case _regression.X_InputType
                            Case DemingModel.InputKind.MultVariables
                                .XData(.N) = xValues(X(1).VarNo)
                                .SumX = .SumX + .XData(.N)
                                ' SumXX keeps the sum of squared X, which the approximate
                                ' intercept error uses later.
                                .SumXX = .SumXX + .XData(.N) ^ 2
                            Case DemingModel.InputKind.OneVariable 'USE MEANS OF X's
                                sx = 0
                                n = 0
                                For i As Integer = 1 To _regression.NumXVars
                                    .X(i, .N) = xValues(X(i).VarNo)
                                    If xValues(X(i).VarNo) <> -1.7E+308 Then
                                        sx = sx + .X(i, .N)
                                        n = n + 1
                                    End If
                                Next i
                                If (n > 0) Then
                                    .XData(.N) = sx / n
                                    .SumX = .SumX + .XData(.N)
                                    .SumXX = .SumXX + .XData(.N) ^ 2
                                End If
                            End Select

                            'power regression requires positive values
                            If _regression.Reg_Type = DemingModel.RegressionKind.Power Then
                                ' Any non-positive X or Y ends the whole run, and the groups are
                                ' left partly filled.
                                If .XData(.N) <= 0 Or .YData(.N) <= 0 Then
                                    _errorMessage = StringTable2.GetText(885530)
                                    Exit Sub
                                End If
                            End If

                        End With

                    Else
                        _regression.MissingCount = _regression.MissingCount + 1
                    End If
                End If
            Next Row

            'CHECK IF ROWS WERE PROCESSED (ANY DATA EXISTS)
            If _regression.NumRowsProcessed = 0 Then
                _errorMessage = StringTable2.GetText(885886)
                Exit Sub
            End If


            'TESTS IF ANY OBSERVATIONS HAVE BEEN PROCESSED
            If _regression.NumGroupingLevels <= 1 Then 'single group
                ' With several groups, an empty group does not stop the run; it is marked with
                ' BetaError further down.
                If _regression.Group(1).N = 0 Then
                    _errorMessage = StringTable2.GetText(886018)
                    Exit Sub
                End If
            End If

            'TOTALS
            Output = StringTable2.GetText(886176)
            With _panelForm
                ' Output is appended to rather than replaced, so each later note repeats the
                ' earlier text too.
                Call RichTextHelper.AppendNote(.RichTextBox_Notes, Output)
            End With

            For Gnum = 1 To _regression.NumGroupingLevels
                If _regression.NumGroupingLevels > 1 Then
                    'print results
                    Output = Output & StringTable2.GetText(886235) & Gnum
                    With _panelForm
                        Call RichTextHelper.AppendNote(.RichTextBox_Notes, Output)
                    End With
                End If
                With _regression.Group(Gnum)
                    ' ComputeSums runs for every group, including empty ones, before N is checked.
                    Call .ComputeSums(_regression.NumYVars, _regression.NumXVars)
                    If .N > 0 Then
                        'compute estimates
                        If _regression.Reg_Type = DemingModel.RegressionKind.Linear Then
                            Call DemingCalculator.ComputeGroupStats(Gnum, _regression, 0)
                        ElseIf _regression.Reg_Type = DemingModel.RegressionKind.Power Then
                            Call DemingCalculator.IterateWeights(Gnum, _regression, 0)
                        End If

                        ' When the fit sets BetaError, the group gets no standard errors and no
                        ' statistics.
                        If .BetaError Then
                        Else
                            If _regression.SE_Type = DemingModel.ErrorKind.JackKnife Then
                                Output = Output & StringTable2.GetText(886252)
                                With _panelForm
                                    Call RichTextHelper.AppendNote(.RichTextBox_Notes, Output)
                                End With
                                Call DemingCalculator.ComputeJackknife(Gnum, _regression)

                            Else 'approximation method
                                ' This approximation derives the slope error from the correlation.
                                ' For example, Beta(1) = 2, Corr = 0.8 and N = 10 give 4 × 0.5625
                                ' / 8 = 0.28125, and its square root is about 0.530. A finite
                                ' result needs N above 2 and a nonzero Corr.
                                .BetaSE(1) = Math.Sqrt((.Beta(1) ^ 2) * ((1 - (.Corr ^ 2)) / (.Corr ^ 2) / (.N - 2)))
                                ' The intercept error scales the slope variance by the mean of
                                ' squared X. Continuing the example with SumXX = 50, this is
                                ' 0.28125 × 5 = 1.40625, whose square root is about 1.186.
                                .BetaSE(0) = Math.Sqrt((.BetaSE(1) ^ 2) * (.SumXX / .N))
                            End If

                            ' The final statistics are computed after the standard errors have
                            ' been set by either method.
                            Call DemingCalculator.ComputeStatistics(Gnum, _regression)

                        End If
                    Else
                        ' A group with no observations is flagged instead of fitted.
                        .BetaError = True
                    End If
                End With
            Next

        End Sub

    End Class
End Namespace
