Namespace Charting
Partial Module ChartStructures
    Partial Public Structure MetaType

        ''' <summary>The defaults (Initialize) under the names its callers use: Reset, AllocateArrays.</summary>
        Friend Sub Reset()
            Initialize()
        End Sub

        Friend Sub AllocateArrays()
            Initialize()
        End Sub

    End Structure
End Module
End Namespace
