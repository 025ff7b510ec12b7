Option Strict Off
Option Explicit On

Namespace Charting
    Partial Module TableUtil

        ''' <summary>
        ''' Completes a 2 x 2 table record from its cells Measure21, Measure22 (row 1) and
        ''' Measure23, Measure24 (row 2): the row sizes Measure15 and Measure16, the column totals
        ''' Measure13 and Measure14, the total Measure17, the row proportions Measure18 and
        ''' Measure19 and the pooled proportion Measure20 (0 for an empty row or table). Measure01
        ''' is set to 1 to mark the record as completed. Cells 10, 20 / 30, 40 give margins 30, 70,
        ''' 40, 60 and total 100.
        ''' </summary>
        Public Sub CompleteTable(ByRef table As PlotData.NumericRecord)
            With table
                .Measure15 = .Measure21 + .Measure22
                .Measure16 = .Measure23 + .Measure24
                .Measure13 = .Measure21 + .Measure23
                .Measure14 = .Measure22 + .Measure24
                .Measure17 = .Measure15 + .Measure16
                .Measure18 = If(.Measure15 > 0, .Measure21 / .Measure15, 0.0#)
                .Measure19 = If(.Measure16 > 0, .Measure23 / .Measure16, 0.0#)
                .Measure20 = If(.Measure17 > 0, .Measure13 / .Measure17, 0.0#)
                .Measure01 = 1
            End With
        End Sub

    End Module
End Namespace
