Namespace Charting
Partial Module AxisLayoutModule

    ''' <summary>
    ''' Gives a QC chart's plot data the arrays its reader writes by index: four margins and log
    ''' scales (sides 0 to 3), the two grid-line flags and the group variable list.
    ''' </summary>
    Private Sub InitPlotData(ByRef pd As QCPlotDataType)
        ReDim pd.Margin(3), pd.LogScale(3), pd.iGridLine1(1), pd.iGridLine2(1), pd.GroupVars(0)
    End Sub

End Module
End Namespace
