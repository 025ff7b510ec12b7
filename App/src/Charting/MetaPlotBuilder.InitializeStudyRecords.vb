Namespace Charting
Partial Module MetaPlotBuilder

    ''' <summary>
    ''' Clears records(first..last): no label or group, symbol 2 (that of group level 1; 1 is the
    ''' summaries'), and room for contrasts 1 to 3 in each result array.
    ''' </summary>
    Sub InitializeStudyRecords(ByVal first As Integer, ByVal last As Integer, ByRef records() As MetaStudy.StudyRecord)
        For index As Integer = first To last
            records(index) = New MetaStudy.StudyRecord
            With records(index)
                .Label = ""
                .Group = ""
                .Symbol = 2
                ReDim .tableCells(3), .LogLimits(3), .Heterogeneity(3), .FixedTest(3), .CombinedTest(3), .WeightPercent(3)
            End With
        Next index
    End Sub

End Module
End Namespace
