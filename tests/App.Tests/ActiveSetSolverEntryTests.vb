Imports System.Reflection
Imports Charting

' The bounded nonlinear fit (procedure 15) reads its model as text; the first line of
' LoadVariables compares that text with hidden string 50052, and the parser and evaluator take
' their operators, brackets and name prefixes from hidden strings, so no model text reaches the
' fit without the string table. The entry must then stop before the fit instead of running its
' steps on arrays that were never sized.
Public Class ActiveSetSolverEntryTests
    <Fact>
    Public Sub WithoutAModelTheEntryStopsBeforeTheFit()
        Dim solver As New ActiveSetSolver()
        Using panel As New BRAVATRO.PanelFrm()
            solver.Run(15, Nothing, panel)
        End Using
        Dim field = Function(name As String) GetType(ActiveSetSolver).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(solver)
        ' No rows were read (RowResiduals unsized) and no iteration ran (IterationCount counts them).
        Assert.Null(field("RowResiduals"))
        Assert.Equal(0, CInt(field("IterationCount")))
    End Sub
End Class
