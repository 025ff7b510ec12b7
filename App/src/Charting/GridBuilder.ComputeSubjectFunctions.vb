Namespace Charting
Partial Friend NotInheritable Class GridBuilder

    ''' <summary>
    ''' For the subject layouts above 14 (RunReport): turns the row just loaded into _varValues into
    ''' one figure per column in Totals. Layouts 15 and 16 score each group with the coefficients
    ''' that layouts 7 and 8 print (Weights, MatrixC; column 0 is the constant); layout 17 gives the
    ''' subject's value on each of the WideColumns functions, as layout 10 does for the group means.
    ''' </summary>
    Private Sub ComputeSubjectFunctions()

        Dim g As Integer, k As Integer

        Select Case Layout
            Case 15, 16
                For g = 1 To MaxIndex
                    If Layout = 15 Then Totals(g) = Weights(g, 0) Else Totals(g) = MatrixC(g, 0)
                    For k = 1 To _columnTotal
                        If VisitState(k) = 1 Then
                            If Layout = 15 Then
                                Totals(g) = Totals(g) + _varValues(_factors(k).Var.VarNo) * Weights(g, k)
                            Else
                                Totals(g) = Totals(g) + _varValues(_factors(k).Var.VarNo) * MatrixC(g, k)
                            End If
                        End If
                    Next k
                Next g
            Case 17
                For g = 1 To WideColumns
                    Totals(g) = Factors(0, g)
                    For k = 1 To EnteredCount
                        Totals(g) = Totals(g) + _varValues(_factors(InputOrder(k)).Var.VarNo) * Factors(k, g)
                    Next k
                Next g
        End Select

    End Sub

End Class
End Namespace
