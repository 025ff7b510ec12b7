' Gathers the numeric values of one selected variable over a row range of the panel's data and
' stores them in a sample array, counting them and keeping their running total, while progress
' notes go to the panel's notes box. A second routine turns those samples into scatter-plot points
' by pairing values from the two ends of the array. Run is the entry point: it stores the records
' and panel in fields, fills Messages for the procedure code, then loads the data and refreshes
' the report. The routines share state only through the class fields, so Panel, Messages and
' ParameterRows must be set before LoadVariableData or BuildScatterPlot reads them.
Option Strict Off
Imports VB = Microsoft.VisualBasic
Namespace Charting
Partial Friend NotInheritable Class DescriptiveStatistics

    Dim TitleText As String
    Dim NoteText As String
    Dim FileName As String
    Dim FirstRowIndex As Integer
    Dim LastRowIndex As Integer
    Dim RowOffset As Integer
    Dim ColumnOffset As Integer
    Dim PageNumber As Integer
    Dim MaxRows As Integer
    Dim MinRows As Integer
    Dim StartIndex As Integer
    Dim EndIndex As Integer
    Dim StepSize As Integer
    Dim GroupCount2 As Integer
    Dim VariableCount As Integer
    Dim ResultCount As Integer
    Dim Caption As String
    Dim SampleSize As Integer
    Dim WindowWidth As Integer
    Dim WindowHeight As Integer
    Dim XLabel As String
    Dim YLabel As String
    Dim TLabel As String
    Dim Precision As Integer
    Dim DecimalPlaces As Integer
    Dim GroupLabel As String
    Dim ColumnHeader As String
    Dim VariableName As String
    Dim UnitText As String
    Dim MeanValue As Double
    Dim VarianceValue As Double
    Dim RowCursor As Integer
    Dim OutputText As String
    Dim MinValue As Double
    Dim MaxValue As Double
    Dim ErrorMessage As String
    Dim ResultCode As Integer
    Dim CopyIndex As Integer
    Dim SelectedIndex As Integer
    Dim PrefixText As String
    Dim NotesText As String
    Dim ReportText As String
    Dim HeaderText2 As String
    Dim ColumnStart As Integer
    Dim ColumnEnd As Integer
    Dim MethodText As String
    Dim SignificanceLevel As Double
    Dim SampleCount As Integer
    Dim HypothesizedProbability As Double
    Dim Tolerance As Double
    Dim LastIndex As Integer
    Dim FirstIndex As Integer
    Dim ValueCount As Integer
    Dim Rank1 As Integer
    Dim Rank2 As Integer
    Dim Rank3 As Integer
    Dim ExportFlag As Integer
    Dim Rank5 As Integer
    Dim Rank6 As Integer
    Dim Rank7 As Integer
    Dim GroupCount As Integer
    Dim Rank8 As Integer
    Dim Rank9 As Integer
    Dim Rank10 As Integer
    Dim Rank11 As Integer
    Dim Rank12 As Integer
    Dim PlotCount As Integer
    Dim Rank14 As Integer
    Dim Rank15 As Integer
    Dim Rank16 As Integer
    Dim Rank17 As Integer
    Dim Rank18 As Integer
    Dim Rank19 As Integer
    Dim ResultName As String
    Dim ResultText As String
    Dim FooterText As String
    Dim HeaderText As String
    Dim Alpha As Double
    Dim Beta As Double
    Dim ChiSquare As Double
    Dim PValue As Double
    Dim Tolerance2 As Double
    Dim LowerTail As Double
    Dim UpperBound As Double
    Dim LowerBound As Double
    Dim Offset As Double
    Dim Margin As Double
    Dim Ratio As Double
    Dim Ceiling As Double
    Dim OptionFlagA As Integer
    Dim OptionFlagB As Integer
    Dim SourceObject As Object
    Dim TargetObject As Object
    Dim ResultObject As Object
    Dim CurrentValue As Object
    ''' <summary>
    ''' Holds the kept values at indexes 1 to MeanState.N. Index 0 is left unused because the count
    ''' is raised before each value is stored.
    ''' </summary>
    Dim Samples() As Double
    ''' <summary>
    ''' After loading, N is the number of non-missing values and Mean holds their sum, not their
    ''' average.
    ''' </summary>
    Dim MeanState As TestResultTypes.MeanType
    Dim RowIndexes() As Integer
    Dim ColumnNames() As String
    Dim HeParameters As PlotData.HeType
    Dim GroupIndexes() As Integer
    Dim ScatPlotInput As PlotData.ScatPlotInType
    Dim ScatPlotOutput As PlotData.ScatPlotInType
    Dim MeanStateA As TestResultTypes.MeanType
    Dim MeanStateB As TestResultTypes.MeanType
    Dim LeftValues() As Double
    Dim RightValues() As Double
    Dim DiffValues() As Double
    Dim LillieforsTest As NormalityTests.NormTestType
    Dim NormTestSecondary As NormalityTests.NormTestType
    Dim MomentTest As NormalityTests.NormTestType
    Dim GroupNames() As String
    Dim Messages() As String
    Dim PlotSettings As StatTypes.AnalysisContext
    Dim PrimaryRuler As PlotData.RulerType
    Dim RulerList() As PlotData.RulerType
    Dim SectionLists() As PlotData.SectionListType
    Dim ScatterPlots() As ChartStructures.ScatterPlotType
    Dim ScatPlotMaker As PlotData.ScatPlotMakeType
    Dim BufferA() As Double
    Dim BufferB() As Double
    Dim BufferC() As Double
    Dim GroupInfos() As Network.PairedStatistic
    Dim PlotConfig As PlotData.AnalysisRow
    Dim ConfidenceInterval As TestResultTypes.ConfidenceSettings
    Dim ParameterRows() As PlotData.VariableInfo
    Dim StateObject1 As Object
    Dim StateObject2 As Object
    Dim StateObject3 As Object
    Dim StateObject4 As Object
    Dim StateObject5 As Object
    Dim StateObject6 As Object
    Dim StateObject7 As Object
    Dim StateObject8 As Object
    Dim StateObject9 As Object
    Dim StateObject10 As Object
    Dim StateObject11 As Object
    Dim StateObject12 As Object
    Dim StateObject13 As Object
    Dim StateObject14 As Object
    Dim StateObject15 As Object
    Dim StateObject16 As Object
    Dim CellValue As ValueModule.ValueType
    Dim CellValueB As ValueModule.ValueType
    Dim CellValueC As ValueModule.ValueType
    Dim CellValueD As ValueModule.ValueType
    Dim ObjectSlot1 As Object
    Dim ObjectSlot2 As Object
    Dim ObjectSlot3 As Object
    Dim ObjectSlot4 As Object
    Dim ObjectSlot5 As Object
    Dim ObjectSlot6 As Object
    Dim ObjectSlot7 As Object
    Dim ObjectSlot8 As Object
    Dim ObjectList() As Object
    Dim Labels() As String
    Dim CodeList() As String
    Dim WilcoxonState As PassMarkovModule.WilcoxonType
    Dim SortedValues() As Double
    Dim ObjectArrayB() As Object
    Dim ValueArray() As Double
    Dim ObjectArrayC() As Object
    Dim FlagObject As Object
    Dim VariableIndexes() As Integer
    Dim SelectionIndexes() As Integer
    Dim Panel As BRAVATRO.PanelFrm
    Dim PanelTitle As String
    Dim Index1 As Integer
    Dim Index2 As Integer
    Dim Index3 As Integer
    Dim Index4 As Integer
    Dim FirstColumn As Integer
    Dim Index6 As Integer

    ''' <summary>
    ''' Reads the variable chosen by VariableIndexes(SelectedIndex) for rows FirstIndex through
    ''' LastIndex. It keeps each row that ConditionChecker accepts and whose value is not missing.
    ''' </summary>
    Private Sub LoadVariableData()
        Dim localFrm As BRAVATRO.PanelFrm

        localFrm = Me.Panel
        RichTextHelper.AppendNote(localFrm.RichTextBox_Notes, Messages(3))

        CellValue.VarNo = Me.VariableIndexes(Me.SelectedIndex)
        CellValue.InternalType = BRAVATRO.Enums._InternalType.Numeric
        ' The label comes from GroupCount and the chosen variable's index. It is kept in
        ' ErrorMessage.
        Me.ErrorMessage = ExportHelpers.BuildLabel(Me.GroupCount, 0, 0, Me.VariableIndexes(Me.SelectedIndex))

        Me.OutputText = ""

        ' The array is sized to ValueCount, so the number of values kept must not exceed
        ' ValueCount, or the store into Samples(N) goes out of range.
        ReDim Me.Samples(Me.ValueCount)

        ' All three mean states and the interval are reset before the loop, so counts and totals
        ' from an earlier run do not carry over.
        BootstrapLimits.ResetMean(Me.MeanStateA)
        BootstrapLimits.ResetMean(Me.MeanStateB)
        BootstrapLimits.ResetMean(Me.MeanState)
        BootstrapLimits.ResetInterval(Me.ConfidenceInterval)

        For RowCursor = Me.FirstIndex To Me.LastIndex
            ' Every row number that is a multiple of 1000 lets the application tick and posts a
            ' note with the row reached. For example, rows 1000 and 2000 each post one note.
            If Me.RowCursor Mod 1000 = 0 Then
                AppHelpers.Tick()
                localFrm = Me.Panel
                RichTextHelper.AppendNote(localFrm.RichTextBox_Notes, StringTable2.GetText(268331) & Me.RowCursor)
            End If

            ' A row is read only when TryAdvance accepts it. Rejected rows add nothing to the
            ' count or the total.
            If ConditionChecker.TryAdvance(Me.RowCursor) Then

                CellValue.Row = Me.RowCursor
                ' CurrentValue is an Object. With Option Strict Off, storing it in a Double array
                ' and adding it to Mean are converted when the code runs.
                Me.CurrentValue = ExportHelpers.GetRowValue(CellValue)
                If Not CellValue.IsMissing Then
                    Me.MeanState.N += 1
                    Me.Samples(Me.MeanState.N) = Me.CurrentValue
                    ' This adds the value to a running total. The division by N is not done here.
                    Me.MeanState.Mean += Me.CurrentValue
                End If
            End If
        Next

        Call AppHelpers.Tick()

    End Sub

    ''' <summary>
    ''' Builds one point for each pair made of the i-th value and the (N-i+1)-th value. X is their
    ''' difference and Y is their midpoint. The points go to a single-group scatter plot.
    ''' </summary>
    Public Sub BuildScatterPlot()

        Dim j As Integer
        Dim k As Integer
        Dim NP1 As Integer
        Dim n2 As Integer
        Dim InParms As ChartStructures.SpInParmsType

        NP1 = Me.MeanState.N
        ' Fewer than four kept values ends the routine with no plot. With at least four, j below
        ' is at least 2, so the later k > 0 test is met.
        If NP1 < 4 Then Exit Sub

        InParms.Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
        InParms.VariableLabels = Me.GroupCount
        ' The interactive-edit setting comes from ParameterRows(148), while the plot subtype and
        ' display options come from ParameterRows(147).
        InParms.EditInteractive = Me.ParameterRows(148).Settings(0)
        InParms.Overlay = 0
        InParms.NumGroups = 1
        ReDim InParms.GroupName(InParms.NumGroups)
        InParms.GroupName(1) = StringTable2.GetText(118774)
        InParms.Labels.XVar = StringTable2.GetText(1008225)
        InParms.Labels.YVar = StringTable2.GetText(729507)
        InParms.Labels.T = StringTable2.GetText(555450)
        InParms.DataLabelVar = 0
        InParms.Labels.X = InParms.Labels.XVar
        InParms.Labels.Y = InParms.Labels.YVar
        InParms.Labels.T1 = ""
        InParms.Labels.T2 = ""
        InParms.Labels.G = StringTable2.GetText(26418)
        InParms.OutMsg = InParms.Labels.T
        InParms.Labels.XVarDataType = ValueModule.DataKind.Ascending2
        InParms.Labels.YVarDataType = ValueModule.DataKind.Ascending2
        Dim Arrays(0 To 0) As ChartStructures.PlotArrayType
        With Me.ParameterRows(147)
            InParms.PlotSubType = .PlotSubType
            InParms.ShowRadiusPct = .ShowRadiusPct
            InParms.ShowAlpha = .ShowAlpha
            InParms.ShowNoInt = .ShowNoInt
        End With

        ' NP1 / 2 gives a Double, and storing it in an Integer rounds half to even. Taking the
        ' smaller of j and NP1 - j then gives floor(NP1/2). For NP1 = 7, 3.5 rounds to 4, k
        ' becomes 3, and j becomes 3. For NP1 = 5, 2.5 rounds to 2 and j stays 2. A middle value
        ' with no partner is left out.
        j = NP1 / 2
        k = NP1 - j
        If k < j Then j = k
        InParms.NumRows = j
        ' The array is redimensioned to 0..j. It is filled from index 1 to match CopyIndex, so
        ' element 0 stays unused.
        ReDim Arrays(j)
        k = 0
        For CopyIndex = 1 To j
            k = k + 1
            ' n2 counts down from the top while CopyIndex counts up. With NP1 = 5 the pairs are
            ' (1,5) and (2,4).
            n2 = NP1 - Me.CopyIndex + 1
            With Arrays(k)
                .Text = Me.CopyIndex.ToString
                .W = 1
                .F = 1
                ' Worked example: if Samples(1) = 2 and Samples(5) = 10, the point has X = 8 and Y
                ' = 6.
                .X = Samples(n2) - Samples(Me.CopyIndex)
                .Y = (Samples(n2) + Samples(Me.CopyIndex)) / 2
                .Group = 1
            End With
        Next

        If k > 0 Then
            InParms.NumRows = k
            ' The plot is shown on the stored Panel. ResultCode and Labels are passed along with
            ' the setting taken from ParameterRows(147).
            ChartHelpers.ShowScatterPlot(InParms, Arrays, ResultCode, Labels, Me.ParameterRows(147).Settings(0), Me.Panel)
        End If
    End Sub

    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' The fields must be set first because LoadVariableData reads Panel and Messages(3)
        ' straight away.
        ParameterRows = Records
        Panel = Frm
        ' Messages is filled according to ProcIdNum before any note is posted, since the first
        ' note uses Messages(3).
        LookupTables.RouteByCode(ProcIdNum, Messages)
        LoadVariableData()
        RefreshReport()
    End Sub
End Class
End Namespace
