' Prepares the inputs and outputs for a model fit over worksheet data. LoadVariables parses the
' model text, converts it to postfix tokens and finds the positions of the parameter tokens. It
' then maps the model variables and the input column to data columns and sizes RowResiduals and
' PredictedValues by the last filled row. ComputePredictionSE loads one row and turns the
' parameter sensitivities into a standard error of the prediction. BuildPlotParameters reads
' RowResiduals, so LoadVariables must size that array first. All of these methods share state
' through the class fields.
Namespace Charting
Partial Friend NotInheritable Class ActiveSetSolver

#Region "Multiple Scat Plot Settings"
    ''' <summary>
    ''' Plots residuals against row number when ResidualPlotKind is 2, against the predicted value
    ''' when it is 4, and against the values of the model variable at ColumnIndex when it is 5. Any
    ''' other kind leaves Plot_Index and WChk at 0.
    ''' </summary>
    Private Sub BuildPlotParameters()
        Dim WChk As Integer
        Dim Plot_Index As Integer
        Dim D As ChartStructures.SpInParmsType
        Dim Plot() As ChartStructures.PlotArrayType

        D.Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1

        ' There is no overlay and a single group, and each point is later put in group 1.
        D.Overlay = 0
        D.NumGroups = 1
        ReDim D.GroupName(1)
        D.GroupName(1) = StringTable2.GetText(118774)

        D.Labels.G = StringTable2.GetText(26418)
        D.Labels.T1 = ""
        D.Labels.T2 = ""
        D.Labels.XVarDataType = ValueModule.DataKind.Ascending2
        D.Labels.YVarDataType = ValueModule.DataKind.Ascending2

        ' In each case WChk is Plot_Index + 1. Plot_Index selects the Entries holding the plot
        ' settings, and WChk selects the entry holding the interactive flag. The title is the Y
        ' label, a separator text and then the X label.
        Select Case ResidualPlotKind
            Case 2
                Plot_Index = 155
                WChk = 156
                D.Labels.YVar = StringTable2.GetText(13672)
                D.Labels.XVar = StringTable2.GetText(10246)
                D.Labels.X = D.Labels.XVar
                D.Labels.Y = D.Labels.YVar
                D.Labels.T = D.Labels.Y & StringTable2.GetText(531230) & D.Labels.X
                D.Labels.G = ""
                D.OutMsg = StringTable2.GetText(960578)
            Case 4
                Plot_Index = 159
                WChk = 160
                D.Labels.YVar = StringTable2.GetText(13672)
                D.Labels.XVar = StringTable2.GetText(529163)
                D.Labels.X = D.Labels.XVar
                D.Labels.Y = D.Labels.YVar
                D.Labels.T = D.Labels.Y & StringTable2.GetText(531230) & D.Labels.X
                D.Labels.G = ""
                D.OutMsg = StringTable2.GetText(531241)
            Case 5
                Plot_Index = 163
                WChk = 164
                D.Labels.XVar = ExportHelpers.BuildLabel(ColumnSpan, 0, 0, ArgumentArray(ColumnIndex).VarNo)
                D.Labels.YVar = StringTable2.GetText(13672)
                D.Labels.X = D.Labels.XVar
                D.Labels.Y = D.Labels.YVar
                D.Labels.T = D.Labels.Y & StringTable2.GetText(531230) & D.Labels.X
                D.Labels.G = ""
                D.OutMsg = StringTable2.GetText(531294) & ColumnIndex.ToString
                ' In this case the X data type comes from the variable itself, replacing the
                ' Ascending2 default set above.
                D.Labels.XVarDataType = ExportHelpers.GetVarType(ArgumentArray(ColumnIndex).VarNo)
        End Select
        D.VariableLabels = ColumnSpan

        D.EditInteractive = CInt(Entries(WChk).List(0)) 'XY_Interactive
        D.PlotSubType = Entries(Plot_Index).XY_PlotSubType
        D.ShowRadiusPct = Entries(Plot_Index).XY_Showradiuspct
        D.ShowAlpha = Entries(Plot_Index).XY_ShowAlpha
        D.ShowNoInt = Entries(Plot_Index).XY_ShowNoInt

        ' PointCount is a class field, so after return it still holds the number of points
        ' plotted.
        PointCount = 0
        D.NumRows = LastIndex
        ' The array is sized LastIndex + 1 and index 0 is unused. If no row is missing, PointCount
        ' reaches LastIndex, which is the top index.
        ReDim Plot(D.NumRows)
        For Version = 1 To LastIndex
            ' Cases whose value is missing are skipped. PointCount counts only the points kept, so
            ' Plot is filled densely from 1.
            If RowResiduals(Version) <> -1.7E+308 Then
                PointCount = PointCount + 1
                With Plot(PointCount)
                    .Text = Version.ToString
                    .W = 1
                    .F = 1
                    .Group = 1
                    Select Case ResidualPlotKind
                        Case 2
                            Plot(PointCount).Y = RowResiduals(Version)
                            Plot(PointCount).X = Version
                        Case 4
                            Plot(PointCount).Y = RowResiduals(Version)
                            Plot(PointCount).X = PredictedValues(Version)
                        Case 5
                            ' Setting Row first selects the row that GetRowValue reads for this
                            ' variable.
                            ArgumentArray(ColumnIndex).Row = Version
                            Plot(PointCount).Y = RowResiduals(Version)
                            Plot(PointCount).X = ExportHelpers.GetRowValue(ArgumentArray(ColumnIndex))
                    End Select
                End With
            End If
        Next Version
        AppHelpers.Tick()
        If PointCount > 0 Then
            ' The row count drops to the number of points kept. For example, LastIndex 10 with 2
            ' missing rows gives 8.
            D.NumRows = PointCount
            ChartHelpers.ShowScatterPlot(D, Plot, Dimension, Headers, Entries(Plot_Index).List(0), Panel)
        End If
    End Sub

    ''' <summary>
    ''' Computes the prediction's standard error for the current row. ResidualSD,
    ''' InverseNormalMatrix, ParameterStatus, ParameterValues and RelativeStep must already be set.
    ''' Residuals is reused here to hold the derivative of the prediction with respect to each
    ''' parameter.
    ''' </summary>
    Private Sub ComputePredictionSE()
        ExportHelpers.ApplyRowValues(CurrentIndex, ArgIndex, ArgumentArray, Cells, Anchor)
        ' RowMissing is reset on each call, so it only reflects the current row.
        RowMissing = 0

        For ErrorCount = 1 To VariableCount
            ' The value is copied before the check, so VariableValues can hold the sentinel at the slot
            ' that stops the loop.
            VariableValues(ErrorCount) = CDbl(Cells(VariableColumns(ErrorCount)))
            ' -1.7E+308 marks a missing value. RowMissing 1 flags the case and later variables are
            ' not read.
            If Cells(VariableColumns(ErrorCount)) = -1.7E+308 Then
                RowMissing = 1
                Exit For
            End If
        Next ErrorCount

        If ParameterCount > 0 Then
            For ParamIndex = 1 To ParameterCount
                Residuals(ParamIndex) = 0
                ' A zero here skips the derivative, so it contributes 0 to VarianceFactor.
                If ParameterStatus(ParamIndex) <> 0 Then
                    ' The prediction is re-evaluated at the unchanged parameters for each
                    ' parameter, and CenterValue serves as the base of the difference. If either
                    ' evaluation is missing, the derivative stays 0.
                    ComputeSeriesResult()
                    CenterValue = PredictedValue
                    UnperturbedValue = ParameterValues(ParamIndex)
                    If CenterValue <> -1.7E+308 Then
                        ' Forward-difference step scaled to the size of the value, e.g. RelativeStep
                        ' 0.001 and UnperturbedValue 2 give DifferenceStep 0.001 * 2.001 = 0.002001. Adding RelativeStep
                        ' inside keeps the step non-zero when UnperturbedValue is 0.
                        DifferenceStep = RelativeStep * (Math.Abs(UnperturbedValue) + RelativeStep)
                        ParameterValues(ParamIndex) = ParameterValues(ParamIndex) + DifferenceStep
                        ComputeSeriesResult()
                        If PredictedValue <> -1.7E+308 Then
                            Residuals(ParamIndex) = (PredictedValue - CenterValue) / DifferenceStep
                        End If
                    End If
                    ' The original value is restored whether or not the evaluations succeeded, so
                    ' later parameters and later calls see the unperturbed model.
                    ParameterValues(ParamIndex) = UnperturbedValue
                End If
            Next ParamIndex

            ' VarianceFactor = 1 + r'Gr over the derivative vector r and matrix InverseNormalMatrix. PredictionSE is then ResidualSD scaled
            ' by its square root, e.g. VarianceFactor 1.44 gives PredictionSE = 1.2 * ResidualSD.
            VarianceFactor = 1
            For OtherParamIndex = 1 To ParameterCount
                For ParamIndex = 1 To ParameterCount
                    ' The sum runs over every ordered pair (i, j), so off-diagonal terms of the
                    ' matrix are counted from both halves.
                    VarianceFactor = VarianceFactor + _
                        Residuals(ParamIndex) * _
                        Residuals(OtherParamIndex) * _
                        InverseNormalMatrix(OtherParamIndex, ParamIndex)
                Next ParamIndex
            Next OtherParamIndex

            PredictionSE = ResidualSD * Math.Sqrt(VarianceFactor)
        Else
            ' With no parameters the standard error is just ResidualSD, or 0 when the prediction
            ' is missing.
            ComputeSeriesResult()
            If PredictedValue <> -1.7E+308 Then
                CenterValue = PredictedValue
                PredictionSE = ResidualSD
            Else
                PredictionSE = 0
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Each stage can set Message and return early, so callers must check Message before using the
    ''' fields set here.
    ''' </summary>
    Private Sub LoadVariables()
        ' The method returns without parsing when ModelText sorts at or before this string-table
        ' text.
        If ModelText <= StringTable2.GetText(50052) Then
            Exit Sub
        End If
        ParseInput()
        AppHelpers.Tick()
        If Message <> "" Then
            Exit Sub
        End If
        ConvertToPostfix()
        AppHelpers.Tick()
        If Message <> "" Then
            Exit Sub
        End If

        ' Both arrays start as copies of PostfixTokens. PostfixTemplate keeps the tokens
        ' unchanged.
        ReDim PostfixTemplate(PostfixLength)
        ReDim SubstitutedTokens(PostfixLength)
        ReDim ParameterTokenPositions(PostfixLength)
        ParameterTokenCount = 0
        For ErrorCount = 1 To PostfixLength
            SubstitutedTokens(ErrorCount) = PostfixTokens(ErrorCount)
            PostfixTemplate(ErrorCount) = PostfixTokens(ErrorCount)
            ' ParameterTokenPositions collects the positions of codes containing this text, and ParameterTokenCount counts
            ' them.
            If InStr(PostfixTemplate(ErrorCount), StringTable2.GetText(512915)) > 0 Then
                ParameterTokenCount = ParameterTokenCount + 1
                ParameterTokenPositions(ParameterTokenCount) = ErrorCount
            End If
        Next ErrorCount

        ' With no input column, the method sets an error message and builds no arrays.
        If YColumn < 1 Then
            Message = ReportSettings.Messages(584)
            Exit Sub
        End If

        ' One slot past the model variables holds input variable 1, so ArgIndex = VariableCount + 1.
        ArgIndex = VariableCount + 1
        ' Both arrays run from 0 to ArgIndex. Slots 1 to VariableCount hold the model variables
        ' and the last slot holds the input column.
        RowIndexes = New Integer(ArgIndex) {}
        ArgumentArray = New ValueModule.ValueType(ArgIndex) {}
        RowIndexes(ArgIndex) = YColumn
        ArgumentArray(ArgIndex).VarNo = YColumn
        LastDataRow = ExportHelpers.GetLastDataRow()
        ' LastRow becomes the largest last filled row over the input variable and every model
        ' variable.
        LastRow = ExportHelpers.FindLastFilledRow(YColumn, LastDataRow)
        For ColumnIndex = 1 To VariableCount
            ArgumentArray(ColumnIndex).VarNo = VariableColumns(ColumnIndex)
            RowIndexes(ColumnIndex) = VariableColumns(ColumnIndex)
            VariableLastRow = ExportHelpers.FindLastFilledRow(RowIndexes(ColumnIndex), LastDataRow)
            If VariableLastRow > LastRow Then
                LastRow = VariableLastRow
            End If
        Next ColumnIndex

        ' VariableCount + 1 slots are enough because the distinct count cannot exceed
        ' VariableCount. For example, VariableColumns 3, 5, 3 gives DistinctVariables 3, 5 with a
        ' count of 2.
        DistinctVariables = New Integer(VariableCount) {}
        DistinctVariableCount = 0
        ' Builds the distinct entries of VariableColumns in first-seen order. DistinctVariableCount ends as their count,
        ' and duplicates are dropped.
        For ColumnIndex = 1 To VariableCount
            VariableColumn = VariableColumns(ColumnIndex)
            AlreadyListed = 0
            For CharCode = 1 To DistinctVariableCount
                If DistinctVariables(CharCode) = VariableColumn Then
                    AlreadyListed = 1
                    Exit For
                End If
            Next CharCode
            If AlreadyListed = 0 Then
                DistinctVariableCount = DistinctVariableCount + 1
                DistinctVariables(DistinctVariableCount) = VariableColumn  ' Num of Uniqe X's
            End If
        Next ColumnIndex

        LastIndex = LastRow
        ' At least two rows are required. With fewer, Message is set and RowResiduals and
        ' PredictedValues are not resized.
        If LastIndex >= 2 Then
            ReDim RowResiduals(LastIndex)
            ReDim PredictedValues(LastIndex)
        Else
            Message = ReportSettings.Messages(585)
        End If
    End Sub
End Class
End Namespace
