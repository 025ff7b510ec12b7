Namespace Charting
Partial Module DpiScaler

    ''' <summary>How a window is sized when it is shown: as designed, or fitted to the screen.</summary>
    Public Enum SizeMode
        Normal = 0
        Fitted = 1
    End Enum

End Module
End Namespace
