Namespace Charting
Partial Module FitReportModule

    ''' <summary>
    ''' Writes the title block of a curve-fit report section: the section title, followed by the
    ''' group it belongs to when the fit has several groups, as a bookmarked heading, and then the
    ''' model equation of that group (its form with the user's parameter names when it has one).
    ''' </summary>
    Public Sub PrintCurveFitTitle(ByVal Title As String, ByRef DT As CurveFit.CFitType, ByRef G As CurveFit.CFGroupType, ByRef HE As PlotData.HeType)
        If DT.NGrps > 1 Then
            Title = Title & StringTable2.GetText(819999) & DT.GVarName & StringTable2.GetText(519221) & G.GroupLabel
        End If
        Call ReportPrinter.WriteTitle(Title, 0, HE)
        If G.Model0 <> "" Then
            Call ReportPrinter.WriteCell(G.Model0, 0, HE)
        Else
            Call ReportPrinter.WriteCell(G.Model, 0, HE)
        End If
    End Sub

End Module
End Namespace
