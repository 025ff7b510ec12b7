Namespace Charting
Partial Module ReportTitleLayout
    ''' <summary>
    ''' Sizes the per-group arrays of a survival line plot's settings (colour, line width, line
    ''' type and the distribution flags) to 0..MaxGroups.
    ''' </summary>
    Public Sub InitializePageLayout(ByRef parms As ChartDataModule.LinePlotParmsType)
        ReDim parms.ProbDistFlag(ReportSettings.MaxGroups)
        ReDim parms.GroupClr(ReportSettings.MaxGroups)
        ReDim parms.GroupLnWd(ReportSettings.MaxGroups)
        ReDim parms.GroupLnType(ReportSettings.MaxGroups)
    End Sub
End Module
End Namespace
