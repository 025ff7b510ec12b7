' Holds the state of a report-writing procedure in class-level fields and drives it through Run.
' Run stores the caller's record array and panel form and resets the ruler array. It then calls
' the regression, storage-variable and grouped-report steps in that fixed order. Those steps take
' no arguments, so they share data through these fields. Option Strict Off permits late binding
' and implicit narrowing conversions here.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports TXTextControl

Namespace Charting
Partial Friend NotInheritable Class DemingReportWriter
	
	Private ResidualFlag As Integer

	Private _errorMessage As String
	Private _panelForm As BRAVATRO.PanelFrm
	Private Document As PlotData.HeType
	
	Private _lastDataRow As Integer
	Private _rightMargin As Integer
	Private _columnDefinitions() As PlotData.VariableInfo
	Private _firstRow As Integer
	Private _lastRow As Integer
	Private _rulers() As PlotData.RulerType
	Private LineCount As Integer
	
	Private SectionLists() As PlotData.SectionListType
	Private _rowCount As Integer
	
	Private VariableLabelCount As Integer
	Private SpInParms As ChartStructures.SpInParmsType
	
	Private AxisLabels As PlotData.AnalysisRow
	Private _regression As DemingModel.DemingRegType
	Private _cellWidth As Integer
	Private _cellHeight As Integer
	Private _fontSize As Integer
	Private _lineSpacing As Integer
	Private _paddingLeft As Integer
	Private _paddingTop As Integer
	Private _scaleFactor As Integer
	Private _printerDpi As Integer

	Private _regressionPlotEnabled As Integer
	Private _pageHeight As Integer
	Private _differencePlotEnabled As Integer
	
	Private _groupPlotEnabled As Integer
	Private _groupResidualEnabled As Integer

	Private _groupCoefficientEnabled As Integer
	Private _groupEntries() As GroupEntry
	Private _entryItems() As GroupEntry
	
	Private _groupCount As Integer
	Private _entryItemCount As Integer
	Private _currentColumn As Integer
	Private _maxRows As Integer
	Private _numberFormat As PlotData.DecimalFormatType
	
	Private YVarName As String
	Private XVarName As String
	Private _groupSeparator As String

	Private PageCounter As Integer
	Private _recordCount As Integer
	Private _coefficientRowCount As Integer
	Private ColumnHeaders() As String
	Private _columnTitles() As String
	Private _coefficientLabels() As String
	Private RowHeaders() As String
	
	
	Private _storage As StatTypes.StorageType
	

    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' Arrays are reference types, so this shares the caller's array rather than copying it,
        ' and changes made through _columnDefinitions are seen by the caller too.
        _columnDefinitions = Records
        _panelForm = Frm
        ' ReDim without Preserve builds a fresh nine-element array, indexes 0 through 8, so no
        ' rulers carry over from an earlier Run call.
        ReDim _rulers(8)
        ' None of these calls takes arguments, so any input they need reaches them through the
        ' fields assigned above.
        RunRegression()
        WriteStorageVariables()
        WriteGroupedReport()
    End Sub
End Class
End Namespace
