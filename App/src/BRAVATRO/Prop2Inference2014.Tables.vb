Namespace BRAVATRO
Partial Public NotInheritable Class Prop2Inference2014
    ''' <summary>
    ''' A table record (cells Measure21..Measure24 with its margins) of the counts as entered:
    ''' group 1 is X1, Y2 and group 2 is X2, Y1, as in the zero-adjusted _options.Table.
    ''' </summary>
    Private Function TableOfCounts(ByVal counts As Charting.Statistics.InputValuesType) As Charting.PlotData.NumericRecord
        Dim t As Charting.PlotData.NumericRecord = _options.Table
        t.Measure21 = counts.X1
        t.Measure22 = counts.Y2
        t.Measure23 = counts.X2
        t.Measure24 = counts.Y1
        Charting.TableUtil.CompleteTable(t)
        Return t
    End Function

    ''' <summary>The 2 x 2 table of _options.Table's cells at the two-sided level _options.Alpha.</summary>
    Private Function TwoByTwoTable() As Charting.RowData.TableAnalysis
        Dim t As Charting.RowData.TableAnalysis
        t.Cell11 = _options.Table.Measure21 : t.a = t.Cell11
        t.Cell12 = _options.Table.Measure22 : t.b = t.Cell12
        t.Cell21 = _options.Table.Measure23 : t.c = t.Cell21
        t.Cell22 = _options.Table.Measure24 : t.d = t.Cell22
        t.ConfLevel = _options.Alpha
        Return t
    End Function
End Class
End Namespace
