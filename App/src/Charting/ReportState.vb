Namespace Charting
''' <summary>The state a report builder keeps between its steps (PlotReportBuilder holds one; none of its members is read yet).</summary>
Friend NotInheritable Class ReportState
End Class
End Namespace
