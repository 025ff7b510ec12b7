Namespace Charting
Partial Friend NotInheritable Class ReportBuilder12

    ''' <summary>
    ''' The two orders of a pair term from its code, the numbering BuildLookupTable gives them:
    ''' 1 = (1,1), 2 = (1,2), 3 = (2,1), 4 = (2,2), 5 = (1,3), 6 = (3,1), 7 = (2,3), 8 = (3,2),
    ''' 9 = (3,3); any other code (0, an empty layer) gives (0,0).
    ''' </summary>
    Private Sub ParseTerm(ByVal code As Integer, ByRef firstOrder As Integer, ByRef secondOrder As Integer)
        Dim orders As String
        If code >= 1 And code <= 9 Then
            orders = Mid("111221221331233233", 2 * code - 1, 2)
            firstOrder = CInt(Mid(orders, 1, 1))
            secondOrder = CInt(Mid(orders, 2, 1))
        Else
            firstOrder = 0
            secondOrder = 0
        End If
    End Sub

    ''' <summary>LabelListed is 1 when the label TextOption17 is already among Labels(1 .. IntOption47), else 0.</summary>
    Private Sub CheckLabelListed()
        Dim i As Integer
        LabelListed = 0
        For i = 1 To IntOption47
            If Labels(i) = TextOption17 Then
                LabelListed = 1
                Exit For
            End If
        Next i
    End Sub

End Class
End Namespace
