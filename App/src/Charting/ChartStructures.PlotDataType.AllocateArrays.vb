Namespace Charting
Partial Module ChartStructures
    Partial Public Structure PlotDataType

        ''' <summary>The defaults (Initialize) under the name its callers use: AllocateArrays.</summary>
        Friend Sub AllocateArrays()
            Initialize()
        End Sub

    End Structure
End Module
End Namespace
