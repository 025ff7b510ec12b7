Option Strict Off
Option Explicit On
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder13
    ''' <summary>
    ''' The exceptions section of the current segment (ControlChartHelpers.WriteRunExceptions), with
    ''' the segment's lowest and highest subgroup rows in _columnOrder and _rowOrder.
    ''' </summary>
    Private Sub WriteReport()
        _columnOrder(_segmentNumber) = _chartParams.Last
        _rowOrder(_segmentNumber) = 0
        For i As Integer = 1 To _chartParams.obscount
            If Math.Abs(_bars(i).Segment) = _segmentNumber Then
                If _bars(i).Row > _rowOrder(_segmentNumber) Then _rowOrder(_segmentNumber) = _bars(i).Row
                If _bars(i).Row < _columnOrder(_segmentNumber) Then _columnOrder(_segmentNumber) = _bars(i).Row
            End If
        Next
        ControlChartHelpers.WriteRunExceptions(_segmentNumber, _chartParams, _bars, _columnOrder, _rowOrder, _commandNames, _columnLabels, _rulers, _sectionIndex, _sections, _decimalPlaces2, Report, _panel)
    End Sub
End Class
End Namespace
