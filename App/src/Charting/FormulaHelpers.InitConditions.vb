Namespace Charting
    Partial Module FormulaHelpers

        ''' <summary>
        ''' Readies Conditions(1..Count) for parsing: no criterion yet, and room for the two
        ''' criteria (kind and value) of a range, slots 1 and 2.
        ''' </summary>
        Sub InitConditions(ByVal Count As Integer, ByRef Conditions() As ImportSettings.Condition)
            For i As Integer = 1 To Count
                Conditions(i).SelCri = 0
                Conditions(i).VarType = 0
                Conditions(i).NewValue = Nothing
                ReDim Conditions(i).CriArray(2)
                ReDim Conditions(i).ValArray(2)
            Next i
        End Sub

    End Module
End Namespace
