Namespace Charting
Partial Module ResultTypes

    Partial Public Structure PanelData
        ''' <summary>The number of statistic rows of the table.</summary>
        Public GroupCount As Integer
        ''' <summary>The statistic codes of the table's rows in their order (1 to GroupCount).</summary>
        Public GroupOrder() As Integer
        ''' <summary>The row label of each statistic code.</summary>
        Public GroupNames() As String
    End Structure

End Module
End Namespace
