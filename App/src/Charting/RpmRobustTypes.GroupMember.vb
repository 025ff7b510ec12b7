Namespace Charting
Partial Module RpmRobustTypes

    ''' <summary>The group (1-based) that one residual belongs to in the dispersion test.</summary>
    Public Structure GroupMember
        Dim GroupIndex As Integer
    End Structure

End Module
End Namespace
