' Holds the class-level state shared by the steps of a statistics report procedure, along with the
' entry point that runs those steps. Run stores the panel's records and form, sizes Rulers, hands
' the procedure code and Messages to LookupTables.RouteByCode, and then calls five steps in a
' fixed order. The first step, BuildSubMatrices, gets CrossProducts from ComputeCorrelationMatrix
' and copies its leading part into Basis. When MaxBlock exceeds 1, it also copies two blocks into
' InputMatrix and WeightMatrix, and it then replaces CrossProducts with a single-element array.
' Steps exchange data only through these fields, including the loop counters, which keep their
' final values after each loop.
Imports System.Math

Namespace Charting
Partial Friend NotInheritable Class ReportBuilder3

    '**************************************************************
    '*      Corr class
    '**************************************************************

    Dim Scale As Double

    Dim InputCount As Integer
    Dim _plotNumber As Integer
    ''' <summary>
    ''' Class-level loop counter over CrossProducts columns when copying into Basis; after the loop
    ''' it holds PredictorCount + 1, or 1 when PredictorCount is below 1.
    ''' </summary>
    Dim ColumnIndex2 As Integer
    Dim _pqTerm As Double
    Dim _minValueX As Double
    Dim Epsilon As Double
    Dim _rangeX As Double
    Dim CholeskyMatrix(,) As Double
    Dim _dataValues() As Double

    '**************************************************************
    '*      Corr_Vars class
    '**************************************************************

    Dim ColumnHeaders() As String
    Dim ColumnLabelPrefix As String
    Dim Factors() As StatisticalTypes.FactorType
    ''' <summary>
    ''' Filled by ComputeCorrelationMatrix and read with 1-based indices; a successful pass through
    ''' BuildSubMatrices shrinks it to one zero element, so its earlier values survive only in
    ''' Basis, InputMatrix and WeightMatrix.
    ''' </summary>
    Dim CrossProducts(,) As Double
    ''' <summary>
    ''' Sized 0 to ObservationCount by 0 to PredictorCount, so row 0 and column 0 stay zero and only
    ''' the 1-based part is copied from CrossProducts.
    ''' </summary>
    Dim Basis(,) As Double
    ''' <summary>
    ''' Side length of the square block copied into InputMatrix; at 1 or below, neither InputMatrix
    ''' nor WeightMatrix is rebuilt, so both keep whatever they last held.
    ''' </summary>
    Dim MaxBlock As Integer
    ''' <summary>
    ''' Offset added to a block column to find its CrossProducts column, and also the count of
    ''' leading CrossProducts rows copied into WeightMatrix.
    ''' </summary>
    Dim BlockRowStart As Integer
    Dim ObservationCount As Integer
    Dim PredictorCount As Integer
    Dim _raoM As Double
    Dim _axisLabel As String
    Dim DoubleSpacing As Integer

    '**************************************************************
    '*      CP_MeanSD class
    '**************************************************************


    Dim _df1 As Double
    Dim _df2 As Double
    Dim PivotValue As Double
    Dim _fDf1 As Double
    Dim _fDf2 As Double
    Dim _tickIndices() As Integer

    '**************************************************************
    '*      CP_Rank class
    '**************************************************************


    Dim _tickValues() As Double
    Dim _plotWidth As Double
    Dim _eigenvalues() As Double
    Dim _firstSetSize As Double
    Dim _secondSetSize As Double
    Dim _seriesCount As Integer

    '**************************************************************
    '*      Part_Vars class
    '**************************************************************


    Dim _raoF As Double
    ''' <summary>
    ''' Any non-empty text here after ComputeCorrelationMatrix makes BuildSubMatrices return before
    ''' Basis, the block matrices or CrossProducts are touched.
    ''' </summary>
    Dim ErrorMessage As String
    Dim _fProbability As Double
    Dim OutputPanel As BRAVATRO.PanelFrm

    '**************************************************************
    '*      Regr_Vars class
    '**************************************************************

    Dim Header As PlotData.HeType


    Dim Index As Integer
    Dim CellIndex As Integer
    Dim BlockStart As Integer
    Dim _scatterInType As PlotData.ScatPlotInType

    Dim _editItem As Integer
    Dim BlockFirst As Integer
    Dim BlockLast As Integer
    Dim ColumnCounter As Integer
    ''' <summary>
    ''' Despite its name, this holds a CrossProducts column index: block column plus BlockRowStart.
    ''' </summary>
    Dim _shiftedRow As Integer
    Dim ModelIndex As Integer
    Dim _markerStyle As Integer
    Dim _dimensionLimit As Integer
    Dim _groupCount As Integer
    Dim _labelIndex As Integer
    Dim _yColumn As Integer
    Dim _xColumn As Integer
    Dim _variableTotal As Integer

    Dim _residualGrid(,) As Double
    Dim SourceMatrix(,) As Double
    Dim ExpandedMatrix(,) As Double
    Dim BlockSize As Integer
    Dim _lastIndex As Integer
    Dim _cellValues() As Double
    Dim ErrorCode As Integer
    Dim _largerBlockSize As Integer
    Dim ColumnOffset As Integer

    Dim PrintSettings As MatrixPrinter.MatPrintType
    Dim BlockRowEnd As Integer
    Dim OffsetRow As Integer
    Dim BlockColEnd As Integer
    Dim SecondBlockSize As Integer

    Dim ReadStatus As Integer
    Dim CriterionLimit As Double

    Dim _minSeries As Integer
    Dim ValidModelCount As Integer
    Dim ModelCount As Integer
    ''' <summary>
    ''' Offset added to a block row to find its CrossProducts row when filling InputMatrix.
    ''' </summary>
    Dim BlockColStart As Integer
    Dim HalfColumnCount As Integer
    Dim CandidateCount As Integer
    Dim _yStart As Integer
    Dim _zStart As Integer

    Dim _plotSeriesArray() As PlotData.VariableInfo
    Dim Cells() As Object


    '**************************************************************
    '*      Ttest_Vars class
    '**************************************************************

    Dim _pRemaining As Double
    Dim _factorArray() As StatisticalTypes.FactorType
    Dim InputMatrix(,) As Double
    Dim _mode As Integer

    Dim _pq As Double
    Dim _qRemaining As Double
    Dim ShiftedIndex As Integer

    Dim OneMinusEntryXSquared As Double

    Dim WeightMatrix(,) As Double
    Dim WeightedDenominator As Double

    Dim _coefficientGrid(,) As Double
    Dim MatrixEntryA As Double
    Dim UpdatedEntry As Double
    Dim EntryX As Double

    Dim EntryY As Double
    Dim ColumnIndex As Integer

    '**************************************************************
    '*      Graph_Vars class
    '**************************************************************
    Dim ModelFlags() As Integer

    Dim RowLabels() As String
    Dim Label As String
    Dim _columnNames() As String
    Dim _seriesNames() As String

    Dim _factorLevels() As StatisticalTypes.FactorType
    Dim Messages() As String
    Dim Rulers() As PlotData.RulerType

    Dim _xScale As Double
    Dim _yScale As Double
    Dim ValueI As Double
    Dim ValueJ As Double

    Dim _rotationMatrix(,) As Double
    Dim _plotTextItem As Integer
    Dim ResultMatrix(,) As Double

    Dim CompletedFlag As Integer
    Dim PageCount As Integer

    Dim Sections() As PlotData.SectionListType

    Dim _leftPad As Integer
    Dim _rightPad As Integer
    Dim _topPad As Integer


    Dim _bottomPad As Integer
    Dim _fontWeight As Integer
    Dim _tickLength As Integer
    Dim _tickCount As Integer
    Dim _minorTickCount As Integer

    Dim _scatterTypes() As ChartStructures.ScatterPlotType

    Dim _makeName As String
    Dim _scatterMakeType As PlotData.ScatPlotMakeType

    Dim ScaleVector() As Double
    Dim SumSquaresCol() As Double
    Dim _seriesIndex As Integer

    '**************************************************************
    '*      Corr_Stuff class
    '**************************************************************

    Dim RunningSum As Double
    Dim MeanRow() As Double
    Dim MeanCol() As Double
    Dim SumQuantity As Double
    Dim SumRate As Double
    Dim SumAmount As Double
    Dim SumValue As Double


    '**************************************************************
    '*      Part_Stuff class
    '**************************************************************

    Dim FirstMatrix(,) As Double


    '**************************************************************
    '*      Regr_Stuff class
    '**************************************************************

    Dim _interactionFactors() As StatisticalTypes.FactorType
    Dim HeaderPending As Integer

    '**************************************************************
    '*      Ttest_Stuff class
    '**************************************************************

    Dim _raoS As Double
    Dim CrossMatrix(,) As Double
    Dim FactorSeed As Integer

    '****************************************************
    '** Type-in Strings.
    '****************************************************

    Dim _outputPath As String
    Dim _htmlHeader As String
    Dim _htmlFooter As String
    Dim _reportTitle As String

    '****************************************************
    '** Graphics, fonts, array of values...
    '****************************************************


    Dim ColumnSpecs() As ValueModule.ValueType

    '****************************************************
    '** Number Type Variables
    '****************************************************


    Dim Quantity As Double
    Dim Rate As Double
    Dim _format As String
    Dim _separator As String

    '****************************************************
    '** Any other variables that need to be global
    '****************************************************
    Dim FirstVarianceExtracted() As Double
    Dim _fitted() As Double
    Dim SecondVarianceExtracted() As Double

    Dim _wilksLambda As Double
    Dim _groupLabels() As String

    Dim Amount As Double
    Dim FirstRedundancy() As Double

    Dim ColumnDifference As Double
    Dim Values() As Double

    Dim _cellObjects() As Object
    Dim _dataSource As String

    Dim Coefficients() As Double
    Dim _factorSet() As StatisticalTypes.FactorType
    Dim _headers() As String

    Dim _dataObjects() As Object

    Dim _sheetName As String
    Dim _factorBuffer() As StatisticalTypes.FactorType

    Private Sub BuildSubMatrices()
        '****************************************************************
        '*           Update unselected variables
        '*
        '******************************************************************

        ComputeCorrelationMatrix()

        ' On an early return, Basis keeps its previous contents and CrossProducts is left at full
        ' size, because the reset at the end of this method is skipped.
        If Len(ErrorMessage) > 0 Then Exit Sub

        '****************************************************************
        '* This part is to use the full Basis for heteroskedasticity or
        '* regression effect size functions.
        '******************************************************************
        Basis = New Double(ObservationCount, PredictorCount) {}
        ' Outer loop walks columns and inner loop walks rows, so CrossProducts needs at least
        ' ObservationCount rows and PredictorCount columns above index 0.
        For ColumnIndex2 = 1 To PredictorCount
            For ColumnIndex = 1 To ObservationCount
                Basis(ColumnIndex, ColumnIndex2) = CrossProducts(ColumnIndex, ColumnIndex2)
            Next
        Next

        '****************************************************************
        '* For partial correlation.
        '******************************************************************
        If MaxBlock > 1 Then
            ' Both new arrays start zeroed, and index 0 of each dimension is never written.
            InputMatrix = New Double(MaxBlock, MaxBlock) {}
            ' Rows 1 to BlockRowStart of the block's columns, which are the CrossProducts rows
            ' that come before the block's own rows when BlockColStart equals BlockRowStart.
            WeightMatrix = New Double(BlockRowStart, MaxBlock) {}

            AppHelpers.Tick()
            For ColumnCounter = 1 To MaxBlock
                _shiftedRow = ColumnCounter + BlockRowStart
                For Index = 1 To MaxBlock
                    ' With MaxBlock = 2, BlockColStart = 1 and BlockRowStart = 3, entry (1,1)
                    ' comes from CrossProducts(2,4) and entry (2,2) from CrossProducts(3,5).
                    ' CrossProducts therefore needs BlockColStart + MaxBlock rows and
                    ' BlockRowStart + MaxBlock columns.
                    InputMatrix(Index, ColumnCounter) = CrossProducts(Index + BlockColStart, _shiftedRow)
                Next
            Next

            AppHelpers.Tick()
            For ColumnCounter = 1 To MaxBlock
                _shiftedRow = ColumnCounter + BlockRowStart
                For Index = 1 To BlockRowStart
                    ' Continuing that example, WeightMatrix(1..3, 1..2) comes from
                    ' CrossProducts(1..3, 4..5), the same columns InputMatrix used.
                    WeightMatrix(Index, ColumnCounter) = CrossProducts(Index, _shiftedRow)
                Next
            Next
        End If

        '****************************************************************
        '* Sets the data matrix after transform of varaibles.
        '******************************************************************
        CrossProducts = New Double(0, 0) {}

    End Sub



    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' Only the array reference is stored, so later reads through this field see changes the
        ' caller makes to the elements; reassigning the field never affects the caller's variable
        ' despite ByRef.
        _plotSeriesArray = Records
        OutputPanel = Frm
        ' ReDim without Preserve gives a fresh array with indices 0 through 8, nine default
        ' elements, and drops any rulers from an earlier run.
        ReDim Rulers(8)
        ' Runs before any computation step, with Messages passed in its current state.
        LookupTables.RouteByCode(ProcIdNum, Messages)
        ' Run does not test ErrorMessage between calls, so the steps after BuildSubMatrices
        ' execute even when it returned early, and they see whatever field state that left.
        BuildSubMatrices()
        OrthogonalizeBasis()
        DecomposeMatrix()
        BuildReport()
        BuildFactorLabels()
    End Sub
End Class
End Namespace
