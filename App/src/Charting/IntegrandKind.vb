Namespace Charting
Partial Module Integration
    ''' <summary>
    ''' The function an integration job integrates.
    ''' </summary>
    Friend Enum IntegrandKind
        Density = 0
    End Enum
End Module
End Namespace
