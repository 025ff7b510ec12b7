Namespace Charting
Partial Friend NotInheritable Class DataAnalyzer

    ''' <summary>
    ''' Section 55: the members of each cluster of the kept solution, one page (BuildPage's page 4)
    ''' per cluster. The kept assignment and centres are restored first.
    ''' </summary>
    Private Sub WriteRepeatedSection()
        InitializeMatrix()
        For Rows = 1 To InputPosition
            SectionStart = 4
            BuildPage()
        Next
    End Sub

    ''' <summary>
    ''' Ends the report with the message that stopped the run, when there is one.
    ''' </summary>
    Private Sub WriteComments()
        If Len(_errorMessage) > 0 Then
            ReportPrinter.WriteCell(_errorMessage, 0, HeKind)
            ReportPrinter.Commit(HeKind)
        End If
    End Sub

End Class
End Namespace
