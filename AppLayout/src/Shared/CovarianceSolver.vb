''' <summary>
''' Reads the entry of a Kaplan-Meier field (panel type 83) for LabelLayout.TryParseEntry: a list
''' or series of numbers as RangeParser reads them, each within plus or minus the bound the caller
''' passes as text (half the width of the field's range). values gets the numbers from index 1 and
''' numCount their count; the entry has no second list, so extraCount is 0. On a fault errorMsg
''' gets the part at fault. The KM type, base letter and modes are taken as passed: the reading
''' does not depend on them.
''' </summary>
Public Module CovarianceSolver

    Public Sub ParseEntry(ByVal kmType As Integer, ByVal baseLetter As String, ByVal boundText As String, ByVal entryText As String, ByVal mode1 As Integer, ByVal mode2 As Integer, ByRef numCount As Integer, ByRef extraCount As Integer, ByRef values() As Double, ByRef extraValues() As Double, ByRef errorMsg As String)
        Dim bound As Double = Math.Abs(NumericConverter.ParseDouble(boundText))
        numCount = RangeParser.ConvertEntry(entryText, bound, -bound, values, errorMsg, False)
        extraCount = 0
        ReDim extraValues(0)
    End Sub

End Module
