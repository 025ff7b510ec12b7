Namespace Charting
Partial Friend NotInheritable Class DescriptiveStats
#Region "   ***** Create Plots *****"

    Dim _cellValue As Object ' Central Data Object
    Dim _headerLabels() As String
    Dim _footerLabels() As String
    Dim _pageCount As Integer ' Count of Number of Variables
    Dim _passCount As Integer ' Count of Number of Variables to display
    Dim _lineCount As Integer
    Dim _varNumbers() As Integer ' Array Holding Data Column Position
    Dim _heType As PlotData.HeType ' Structure Holding Header Information
    Dim _varInfo As ImportSettings.VarInfoType ' Visible Variables?
    Dim _pendingValue As Object ' Spread Help object
    Dim _sectionLists() As PlotData.SectionListType ' Structure Holding Create Plot Variables
    Dim _firstValue As ValueModule.ValueType
    Dim _cellReference As ValueModule.ValueType
    Dim _rowIndex As Integer
    Dim _columnIndex As Integer
    Dim _sampleCount As Integer
    Dim _currentItem As ProbabilityCalculator.ChartInput ' Structure Holding Column Data
    Dim _items() As ProbabilityCalculator.DistributionState
    Dim _errorMessage As String
    Dim _annotations() As PlotData.VariableInfo
    Dim _panel As BRAVATRO.PanelFrm
    Dim _sequenceNo As Integer
    Dim _headerStyle As Integer
    Dim _dataStart As Integer
    Dim _dataEnd As Integer
    Dim _marginTop As Integer
    Dim _startIndex As Integer
    Dim _endIndex As Integer
    Dim _rowCount As Integer
    Dim _rulers() As PlotData.RulerType
    Dim _cellValues() As Object
    Dim _codeSuffix As String
    Dim _defaultText As String
    Dim _bodyText As String
    Dim _footerText As String
    Dim _captionText As String
    Dim _labelText As String
    Dim _percentFormat As String
    Dim _decimalPlaces As Integer
    Dim _formatString As String
    Dim _minValue As Double
    Dim _maxValue As Double
    Dim _columnCount As Integer
    Dim _columnJustify As MatrixPrinter.JustifyKind
    Dim _widthMode As MatrixPrinter.ColumnWidthMode
    Dim _customWidthsText As String
    Dim _totalCount As Integer
    Dim _columnWidths() As Integer

#End Region

    ''' <summary>
    ''' Sets up and computes one displayed column; d indexes _varNumbers, so it must lie within that
    ''' array's bounds.
    ''' </summary>
    Private Sub ApplyVariableFormat(ByVal d As Integer)
        _cellReference.VarNo = _varNumbers(d)
        ' This line and the label below both read VarNo, so it has to be assigned first.
        _currentItem.SampleCount = ExportHelpers.FindLastFilledRow(_cellReference.VarNo, _sampleCount)
        _currentItem.VarLabel = ExportHelpers.BuildLabel(_sequenceNo, 0, 0, _cellReference.VarNo)
        ' The section heading is rebuilt only when more than one column is shown; with a single
        ' column _codeSuffix keeps its previous value.
        If _passCount > 1 Then
            _codeSuffix = StringTable2.GetText(49368) & _currentItem.VarLabel & StringTable2.GetText(36886)
        End If
        Select Case _currentItem.Mode
            Case ProbabilityCalculator.ComputeMode.Labelled
                AnalyzeColumn(d)
                ' A non-empty message from AnalyzeColumn ends the pass here, so neither
                ' ComputeExtendedStats nor Compute runs for this column.
                If _errorMessage <> "" Then
                    Return
                End If
                ComputeExtendedStats()
            Case ProbabilityCalculator.ComputeMode.Detailed, ProbabilityCalculator.ComputeMode.Ratios
                ComputeDetailedStats(d)
        End Select
        ' Runs for every mode, including modes with no case above, unless the Labelled branch
        ' returned early.
        Compute()
    End Sub

    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        _annotations = Records
        _panel = Frm
        ReDim _rulers(9)
        ' One pass per displayed column: the column is computed, then its sections are written.
        For d As Integer = 1 To _passCount
            ApplyVariableFormat(d)
            If _errorMessage = "" Then
                UpdateNodes()
                BuildTable()
                BuildReport()
                BuildPrimaryReport()
                BuildSecondaryReport()
            End If
        Next d
    End Sub
End Class
End Namespace
