Namespace BRAVATRO
''' <summary>The enumerations of the power procedures' settings (sides of the alternative).</summary>
Public Module EnumsFromPASS

    Public Enum _AltHypo2
        TwoSided = 0
        OneSided = 1
    End Enum

    Public Enum _AltHypoDirection2
        TwoSided = 0
        Up = 1
        Down = 2
        UpAndDown = 3
    End Enum

End Module
End Namespace
