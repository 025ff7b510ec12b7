Namespace Charting
Partial Module CurveFit

    ' The plot labels of a fit. They stay in a file of their own until
    ' ChartStructures.LabelSubstitutesType is in the build.
    Partial Public Structure FnPlotParmsType
        Public Labels As ChartStructures.LabelSubstitutesType
    End Structure

End Module
End Namespace
