Namespace Charting
Partial Module CurveFit

    ' The bootstrap settings and results of a fit and of each group. They stay in a file of
    ' their own until Network.BootType is in the build.
    Partial Public Structure CFitType
        Public BT As Network.BootType
    End Structure

    Partial Public Structure CFGroupType
        Public BT As Network.BootType
    End Structure

End Module
End Namespace
