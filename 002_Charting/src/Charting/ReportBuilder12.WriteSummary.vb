Namespace Charting
Partial Friend NotInheritable Class ReportBuilder12

    ''' <summary>
    ''' The "Data Summary" section WriteReport2 writes first. No file holds it and nothing the
    ''' callers pass or read tells which figures it lists, so its work cannot be inferred: it is
    ''' left empty on purpose.
    ''' </summary>
    Private Sub WriteSummary()
    End Sub

End Class
End Namespace
