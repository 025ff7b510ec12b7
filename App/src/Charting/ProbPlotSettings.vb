' Holds the working state for a probability-plot procedure and turns panel records into plot input
' parameters. Run stores the panel and its records in fields, and SetProbPlotParameters later
' reads those records by position to fill an SpInParmsType. It then hands the result to
' ProbPlotConverter together with the plot arrays and extra labels. Run must therefore be called
' before SetProbPlotParameters, or dataRecords is Nothing.
Option Strict Off
Imports BRAVATRO
Imports BRAVATRO.Enums
Imports Charting.ChartStructures
Imports Charting.PlotData
Imports Charting.StatisticalTypes
Imports Charting.ImportSettings

Namespace Charting
Friend NotInheritable Class ProbPlotSettings

    Private titleText As String
    Private paramIndex As Integer
    ''' <summary>
    ''' With Option Strict Off, this field and the other fields declared without an As clause are
    ''' typed Object and are bound late.
    ''' </summary>
    Private tempValue
    Private varCount As Integer
    Private validObsCount As Integer
    Private tempObject
    Private rowProductsB As Integer
    Private rowCount As Integer
    Private sectionCount As Integer
    Private columnCount As Integer
    Private groupCount As Integer
    Private factorCount As Integer
    Private levelCount As Integer
    Private labelText As String
    Private startRow As Integer
    Private endRow As Integer
    Private minValue As Double
    Private maxValue As Double
    Private plotIndex As Integer
    Private plotCount As Integer
    Private varName As String
    Private groupName As String
    Private varIndex As Integer
    Private groupIndex As Integer
    Private itemIndex As Integer
    Private obsIndex As Integer
    Private validRowsCount As Integer
    Private missingCount As Integer
    Private sumX As Double
    Private sumY As Double
    Private sumXX As Double
    Private sumXY As Double
    Private formatText As String
    Private firstVar As Integer
    Private lastVar As Integer
    Private firstGroup As Integer
    Private lastGroup As Integer
    Private outputMode As Integer
    Private plotStyle As Integer
    Private plotArrayCount As Integer
    Private currentPlot As PlotArrayType
    Private groupPlot As PlotArrayType
    Private reportWriter As HeType
    Private factors() As FactorType
    Private tempArray()
    Private mdPlotFormat As MDPlotFtype
    Private plotSubsets As SPSubsType
    Private sectionList() As SectionListType
    Private tempA
    Private termProduct
    Private tempB
    Private valueA As ValueModule.ValueType
    Private valueB As ValueModule.ValueType
    Private valueC As ValueModule.ValueType
    Private valueD As ValueModule.ValueType
    Private itemA
    Private itemB
    Private itemC
    Private itemD
    Private itemE
    Private workArrayA()
    Private workArrayB()
    Private currentGroup As GroupRecord
    Private groups() As GroupRecord
    Private symbols() As SymType
    Private tableSettings As AnalysisRow
    Private plotFont As FontType
    Private labelsExtra() As String
    Private rulers() As RulerType
    Private messages() As String
    Private pageIndex As Integer
    Private pageCount As Integer
    Private lineIndex As Integer
    Private lineCount As Integer
    Private columnIndexes() As Integer
    Private sortVar As Integer
    Private freqVar As Integer
    Private labelVar As Integer
    Private axisMin As Double
    Private axisMax As Double
    Private tickCount As Integer
    Private decimalPlaces As Integer
    Private labelSubstitutes As LabelSubstitutesType
    Private footnoteText As String
    Private messageCount As Integer
    Private varNames() As String
    Private varNameCount As Integer
    Private varInfo As VarInfoType
    Private resultCount As Integer
    Private predictedSums() As Double
    Private stepScale() As Integer
    ''' <summary>
    ''' Filled by Run. SetProbPlotParameters indexes it with the item positions it is given, so each
    ''' position must fall inside this array.
    ''' </summary>
    Private dataRecords() As VariableInfo
    Private panel As PanelFrm
    ''' <summary>
    ''' Passed to ExchangeParameters along with plotArrayCount and labelsExtra, so all three
    ''' describe the same set of plot arrays.
    ''' </summary>
    Private plotArrays() As PlotArrayType
    Private errorMessage As String
    ''' <summary>
    ''' Each of the three item arguments is an index into dataRecords. Because inParms is ByRef,
    ''' every field set here and anything ExchangeParameters changes reaches the caller's structure.
    ''' </summary>
    Private Sub SetProbPlotParameters(ByVal subTypeItem As Integer, ByVal editItem As Integer, ByVal shapeItem As Integer, ByRef inParms As SpInParmsType)

        'Set Edit interactive
        inParms.EditInteractive = CInt(dataRecords(editItem).Values(0))

        'Set plot subtype
        inParms.PlotSubType = dataRecords(subTypeItem).ItemIndex
        ' This line reads PlotSubType, so it must run after that field is assigned. The item index
        ' is cast to _ProbPlotSubType, and the converter maps that value to a distribution code.
        inParms.PPP.Distribution = CInt(ProbPlotConverter.GetDistributionCode(CType(inParms.PlotSubType, _ProbPlotSubType)))

        'Set Ppp Shape parm
        inParms.PPP.ShapeParm = CStr(dataRecords(shapeItem).Values(0))

        ' Runs last so that the converter sees the edit flag, subtype, distribution and shape
        ' already set. It also receives the subtype record's first value and its item index
        ' directly.
        ProbPlotConverter.ExchangeParameters(inParms, plotArrays, plotArrayCount, labelsExtra, dataRecords(subTypeItem).Values(0), dataRecords(subTypeItem).ItemIndex, panel)

    End Sub


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold.
    ''' The steps that build this procedure's input for the parts below are not in the files, so
    ''' after taking its inputs it starts nothing, like an id with no case.
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' Arrays are reference types, so this keeps the caller's array itself and not a copy.
        dataRecords = Records
        ' Stored for ExchangeParameters, which receives the panel as its last argument.
        panel = Frm
    End Sub
End Class
End Namespace
