Imports System.Reflection
Imports Charting

' The BRAVATRO analyses run from the entry PanelFrm.RunProcedure calls (Run(ProcIdNum, Records,
' panel)), behind its licence check: the records are the panel's input cells, typed here.
Public Class BravatroAnalysisTests
    Private Shared Function Cells(count As Integer) As PlotData.VariableInfo()
        Dim records(count) As PlotData.VariableInfo
        For i As Integer = 0 To count
            records(i).Values = New Object() {0}
        Next
        Return records
    End Function

    Private Shared Function GetField(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    Private Shared Sub SetField(target As Object, name As String, value As Object)
        target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(target, value)
    End Sub

    Private Shared Sub RunSteps(target As Object, ParamArray names() As String)
        For Each name In names
            target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, Type.EmptyTypes, Nothing).Invoke(target, Nothing)
        Next
    End Sub

    <Fact>
    Public Sub TwoProportionZStatisticOfTheEnteredTable()
        ' Group 1: 30 of 50, group 2: 20 of 50. Pooled p = 0.5, SE = Sqrt(0.25 * 2 / 50) = 0.1,
        ' z = (0.6 - 0.4) / 0.1 = 2.
        Dim records = Cells(520)
        records(216).Values(0) = 30 : records(214).Values(0) = 20
        records(212).Values(0) = 20 : records(215).Values(0) = 30
        records(5).Values(0) = 95 : records(6).Values(0) = 0.5 : records(218).Values(0) = 1000
        Dim analysis As New BRAVATRO.Prop2Inference2014()
        ' Run stops in ConfigureSearch without the string table (a Math function named by hidden
        ' string 166521 is called late-bound), so the steps from the counts on are run here, with
        ' the one confidence level ConfigureSearch sets up.
        Using panel As New BRAVATRO.PanelFrm()
            SetField(analysis, "_cellRows", records)
            SetField(analysis, "_bootOptions", New Network.BootType With {.NAlphas = 1, .Alpha = New Double(1) {}})
            SetField(analysis, "_panel", panel)
            RunSteps(analysis, "LoadInputs", "ComputeProportions", "UpdateOutputs")
        End Using
        Dim options = CType(GetField(analysis, "_options"), Statistics.AnalysisInput)
        Assert.Equal(2.0, options.m_Chi_Sq.Lower, 9)
        Assert.Equal(2.0, options.Hypotheses(1).Ts, 9)
    End Sub
End Class
