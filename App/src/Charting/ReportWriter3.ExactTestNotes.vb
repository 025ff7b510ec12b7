Namespace Charting
Partial Friend Module ReportWriter3

    ''' <summary>
    ''' The footnotes of an exact unconditional test row (the rows FillResult titles 670210,
    ''' 1096663, 1096698 and 669392): those tests search the nuisance proportion with the score
    ''' settings whose largest sample size WriteMaxNNotes reports, so the same notes follow them
    ''' (nothing when MaxNFlag is 0).
    ''' </summary>
    Public Sub WriteExactTestNotes(ByRef input As Statistics.AnalysisInput, ByRef he As PlotData.HeType)
        WriteMaxNNotes(input, he)
    End Sub

End Module
End Namespace
