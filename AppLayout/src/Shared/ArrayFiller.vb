Public Module ArrayFiller

    ''' <summary>Makes values hold at least slots 0 to count, keeping what it holds.</summary>
    Public Sub Fill(ByVal count As Integer, ByRef values() As Double)
        If values Is Nothing Then
            ReDim values(Math.Max(count, 0))
        ElseIf values.GetUpperBound(0) < count Then
            ReDim Preserve values(count)
        End If
    End Sub

End Module
