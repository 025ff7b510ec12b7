Namespace Charting
Partial Friend NotInheritable Class ActiveSetSolver

    Private SumX As Double
    Private SentinelFlag As Integer
    Private NullMarker As Double
    Private SecondLast As Double
    Private Last As Double
    Private RSquared As Double
    Private CorrectedModelSS As Double
    Private MeanSS As Double
    Private ItemCount2 As Integer
    Private HeaderPrinted As Integer
    Private ResidualDF As Double
    Private SEProduct As Double
    Private ColumnCount As Integer
    Private ResidualVariance As Double
    Private Scale As Double
    Private PackedIndex As Integer
    Private CorrectedTotalSS As Double
    Private SumY As Double
    Private SumOfSquares As Double
    Private CriticalT As Double
    Private GroupIndex As Integer
    Private PreviousValue As Double
    Private RowState As Integer
    Private EndIndex As Integer
    Private VariableCursor As Integer
    Private UnmovedCount As Integer
    Private BoundStepFraction As Double
    Private StepFraction As Double
    Private GradientProjection As Double
    Private Height As Double
    Private DecompositionFailed As Integer
    Private Rows As Integer
    Private PackedOffset As Integer
    Private CurrentResidual As Double
    Private UnperturbedParameter As Double
    Private PerturbedIndex As Integer
    Private UnperturbedResidual As Double
    Private IsCollecting As Integer
    Private PreviousResidualSS As Double
    Private ResidualSS As Double
    Private UsedRowCount As Integer
    Private PackedSize As Integer
    Private ThirdCode As Integer
    Private FixedParameterCount As Integer
    Private Flags As Integer
    Private NextChar As String
    Private Pass As Integer
    Private TokenPrecedence As Integer
    Private TopOperator As String
    Private StackTop As Integer
    Private Level As Integer
    Private Index As Integer
    Private Category As Integer
    Private TokenClass As String
    Private CurrentPrefix As String
    Private CurrentToken As String
    Private TokenCount As Integer
    Private Format As String
    Private CurrentLength As Integer
    Private MaxLength As Integer
    Private ItemLength As Integer
    Private LongestItem As Integer
    Private CurrentChar As String
    Private CharPosition As Integer
    Private InputLength As Integer
    Private Prefix As String
    Private Suffix As String
    Private PredictionSE As Double
    Private ResidualSD As Double
    Private OtherParamIndex As Integer
    Private VarianceFactor As Double
    Private Ratio As Double
    Private DifferenceStep As Double
    Private RelativeStep As Double
    Private UnperturbedValue As Double
    Private CenterValue As Double
    Private PredictedValue As Double
    Private ParamIndex As Integer
    Private RowMissing As Integer
    Private Anchor As Integer
    Private VariableColumn As Integer
    Private DistinctVariableCount As Integer
    Private VariableLastRow As Integer
    Private LastRow As Integer
    Private LastDataRow As Integer
    Private ErrorCount As Integer
    Private ParameterTokenCount As Integer
    Private PostfixLength As Integer
    Private DateText As String
    Private Version As Integer
    Private PointCount As Integer
    Private Author As String
    Private Company As String
    Private ArgIndex As Integer
    Private CurrentIndex As Integer
    Private ValidCount As Integer
    Private LineBuffer As String
    Private CellText As String
    Private CellLabel As String
    Private RowCount As Integer
    Private Dimension As Integer
    Private ResidualPlotKind As Integer
    Private FullStep As Double
    Private IterationCount As Integer
    Private LastIndex As Integer
    Private FittedModelText As String
    Private ModelText As String
    Private AlreadyListed As Integer
    Private Print As Integer
    Private Cursor As Integer
    Private Group As Integer
    Private Mark As Integer
    Private Key As String
    Private LengthValue As Integer
    Private Source As String
    Private CharCode As Integer
    Private Batch As Integer
    Private ParameterCount As Integer
    Private MinWidth As Integer
    Private Channel As Integer
    Private UpperLimitColumn As Integer
    Private LowerLimitColumn As Integer
    Private ResidualColumn As Integer
    Private PredictedColumn As Integer
    Private Heading As String
    Private Alpha As Double
    Private Lower As Integer
    Private Upper As Integer
    Private Direction As Integer
    Private Pivot As Integer
    Private ShowPredictedValues As Integer
    Private ShowCorrelationMatrix As Integer
    Private ShowIterations As Integer
    Private MaxIterations As Integer
    Private Message As String
    Private Smoothing As Double
    Private Decay As Double
    Private Damping As Double
    Private MarquardtLambda As Double
    Private Suffix2 As String
    Private OutputPrefix As String
    Private YColumn As Integer
    Private Ceiling As Double
    Private Alignment2 As Integer
    Private ColumnSpan As Integer
    Private FunctionCount As Integer
    Private Dataset As String
    Private ColumnIndex As Integer
    Private ColumnCursor As Integer
    Private Path As String
    Private OperatorChars As String
    Private Precedence As Integer
    Private VariableCount As Integer
    Private Opacity As Integer
    Private Radius As Double
    Private HeData As PlotData.HeType
    Private ScatterInput As PlotData.ScatPlotInType
    Private ScatterPlots As ChartStructures.ScatterPlotType()
    Private SectionList As PlotData.SectionListType()
    Private MatPrint As MatrixPrinter.MatPrintType
    Private ArgumentArray As ValueModule.ValueType()
    Private RowIndexes As Integer()
    Private Calibration As PlotData.AnalysisRow
    Private Rulers As PlotData.RulerType()
    Private Labels As String()
    Private Cells As Object()
    Private Xs As Double()
    Private PredictedValues As Double()
    Private Zs As Double()
    Private RowResiduals As Double()
    Private PlotMaker As PlotData.ScatPlotMakeType
    Private Entries As PlotData.VariableInfo()
    Private Panel As BRAVATRO.PanelFrm
    Private SortOrder As Integer()
    Private Headers As String()
    Private LowerLimit As Double
    Private UpperLimit As Double
    Private HeaderItems As Object()
    Private IterationValues As Object()
    Private ConfidenceLimits As Object()
    Private CorrelationMatrix As Double(,)
    Private InverseNormalMatrix As Double(,)
    Private Titles As String()
    Private Items As String()
    Private LowerBounds As Double()
    Private PostfixTemplate As String()
    Private ParameterValues As Double()
    Private StepStartValues As Double()
    Private ParameterStatus As Double()
    Private WorkMatrix As Double()
    Private NormalMatrix As Double()
    Private SolveVector As Double()
    Private Residuals As Double()
    Private Multipliers As Double()
    Private UpperBounds As Double()
    Private ParameterTokenPositions As Integer()
    Private DistinctVariables As Integer()
    Private SubstitutedTokens As String()
    Private Precedences As Integer()
    Private FunctionNames As String()
    Private FunctionCodes As String()
    Private ValueStack As Double()
    Private OperatorStack As String()
    Private PostfixTokens As String()
    Private InfixTokens As String()
    Private VariableValues As Double()
    Private Positions As Integer()
    Private VariableColumns As Integer()
    Private RowLabels As String()
    Private ColumnLabels As String()
    Private ObservedValues As Double()
    Private ValidValues As Double()

#Region " Private Subroutines "

    ''' <summary>
    ''' Checks the last two entries of ValueStack for the missing-value marker -1.7E+308. If Level
    ''' is below 2, only Message is set and Level, SentinelFlag and NullMarker are left unchanged.
    ''' </summary>
    Private Sub CheckTrailingSentinels()
        Message = ""
        If (Level - 2 < 0) Then
            Message = StringTable2.GetText(724141)
            Exit Sub
        Else
            ' The entries read are at indexes Level - 1 and Level - 2, so with Level = 5 they are
            ' ValueStack(4) and ValueStack(3).
            Last = ValueStack(Level - 1)
            SecondLast = ValueStack(Level - 2)
            ' SentinelFlag is 1 when either entry is missing, not only when both are.
            If (Last = -1.7E+308 Or SecondLast = -1.7E+308) Then
                SentinelFlag = 1
            Else
                SentinelFlag = 0
            End If

            ' Level is lowered by one whether or not a missing value was found. A second call
            ' therefore looks one entry further back: with Level = 5 the first call reads 4 and 3,
            ' and the next reads 3 and 2.
            Level = Level - 1
            NullMarker = -1.7E+308
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Replaces each wrapped row label in FittedModelText with its parameter value, wrapped by the same two texts.
    ''' Arrays are read from index 1 to ParameterCount. When ParameterCount is 0, FittedModelText is unchanged.
    ''' </summary>
    Private Sub BuildLabelRows()
        For ColumnIndex = 1 To ParameterCount
            CellLabel = StringTable2.GetText(37187) & RowLabels(ColumnIndex) & StringTable2.GetText(36886)
            ' With Alignment2 = 2 the value is cut to single precision before it is turned into
            ' text, so 1/3 appears as 0.3333333 rather than 0.333333333333333.
            If Alignment2 = 2 Then
                CellText = Trim(CStr(CSng(ParameterValues(ColumnIndex))))
            Else
                CellText = Trim(CStr(ParameterValues(ColumnIndex)))
            End If
            CellText = StringTable2.GetText(37187) & CellText & StringTable2.GetText(36886)
            ' The replacements run one after another on the updated caption, so text put in for an
            ' earlier row is searched again by later labels.
            FittedModelText = FormatHelpers.ReplaceAllOccurrences(0, FittedModelText, CellLabel, CellText)
        Next ColumnIndex
        ' ColumnIndex keeps its end value of ParameterCount + 1 after the loop, because it is a field
        ' and not a local.
        CellText = ""
        CellLabel = ""
        LineBuffer = ""
    End Sub
#End Region

#Region " Private Subroutines"

    Private Sub CollectValidValues()
        'counts the number of observations that are nonmissing
        ValidCount = 0
        ' SortOrder and ValidValues are sized LastIndex and filled from index 1. When LastIndex is
        ' 0 the loop does not run and no plot is shown.
        ReDim SortOrder(LastIndex)
        RankUtilities.SortIndices2(LastIndex, RowResiduals, SortOrder)

        'Get the data that will be used in the calculations
        '  for this procedure. Remove the missing values.
        ReDim ValidValues(LastIndex)
        For CurrentIndex = 1 To LastIndex
            ' The values are filtered after ordering, so ValidValues keeps the order given by
            ' SortOrder with the missing ones dropped. For example, LastIndex = 4 with one missing
            ' value gives ValidCount = 3.
            If RowResiduals(SortOrder(CurrentIndex)) <> -1.7E+308 Then
                ValidCount = ValidCount + 1
                ValidValues(ValidCount) = RowResiduals(SortOrder(CurrentIndex))
            End If
        Next CurrentIndex

        ' Only the first ValidCount entries are filled, and the ones above stay 0, which is why
        ' ValidCount goes with the array. If every value is missing, no plot is shown.
        If ValidCount > 0 Then
            AppHelpers.Tick()
            PlotDialogs.ShowProbabilityPlot(Entries(151), Entries(152), ColumnSpan, Dimension, Headers, ValidCount, ValidValues, StringTable2.GetText(526401) & OutputPrefix, Panel, 1, 0)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        Entries = Records
        Panel = Frm
        ReDim Rulers(7)
        LookupTables.RouteByCode(ProcIdNum, Labels)
        ' The steps run in the order their values need: the model and the data (LoadVariables),
        ' the start values held within their bounds, the fit, the covariance matrix, the report,
        ' the predicted values and bands, then the plots. A stage that fails says so only
        ' through Message, so the run stops there; without a model or with fewer than two rows
        ' the value arrays stay unsized. CheckTrailingSentinels is a check of the evaluation
        ' stack, not a step.
        LoadVariables()
        If Message <> "" Or RowResiduals Is Nothing Then Exit Sub
        UpdateBounds()
        Solve()
        If Message <> "" Then Exit Sub
        BuildSystemMatrix()
        BuildLabelRows()
        WriteSummaryPage()
        WriteMatrixTable()
        WritePredictedValues()
        ApplyBands()
        BuildPlotParameters()
        CollectValidValues()
    End Sub
End Class
End Namespace
