Imports Charting

' The model formula of the regression procedures (ModelFitter.ParseModelFormula): operators are
' the table's strings for their numbers, so the models are written with the same lookups.
Public Class ModelFormulaTests
    Private Shared ReadOnly Plus As String = StringTable2.GetText(181242)
    Private Shared ReadOnly Star As String = StringTable2.GetText(181313)
    Private Shared ReadOnly Bar As String = StringTable2.GetText(272517)

    Private Shared Function Parse(model As String, maxOrder As Integer, ParamArray fixedFlags() As Integer) As Statistics.MdlModelType
        Dim m As New Statistics.MdlModelType
        m.InModel = model : m.MaxOrder = maxOrder : m.NumXVars = fixedFlags.Length
        ReDim m.Vars(fixedFlags.Length)
        For i As Integer = 1 To fixedFlags.Length
            m.Vars(i).VarName = ChrW(AscW("A"c) + i - 1)
            m.Vars(i).Fixed = fixedFlags(i - 1)
        Next
        ModelFitter.ParseModelFormula(m)
        Return m
    End Function

    <Fact>
    Public Sub CrossingUpToTheMaximumOrderListsTermsByOrder()
        ' A|B|C with at most two variables a term: A + B + C + AB + AC + BC.
        Dim m = Parse("a" & Bar & "b" & Bar & "c", 2, 0, 0, 0)
        Assert.Equal("", m.FormError)
        Assert.Equal(String.Join(Plus, "A", "B", "C", "A" & Star & "B", "A" & Star & "C", "B" & Star & "C"), m.OutModel)
    End Sub

    <Fact>
    Public Sub ProductOfASumIsMultipliedOutAndFixedRepeatsDropped()
        ' (A + B) * A with A fixed: A*A becomes A, which the first term already is; B*A stays.
        Dim m = Parse(StringTable2.GetText(37187) & "A" & Plus & "B" & StringTable2.GetText(36886) & Star & "A", 0, 2, 0)
        Assert.Equal("A" & Plus & "B" & Star & "A", m.OutModel)
    End Sub

    <Fact>
    Public Sub UnbalancedBracketIsAnError()
        Dim m = Parse(StringTable2.GetText(37187) & "A" & Plus & "B", 0, 0, 0)
        Assert.Equal(StringTable2.GetText(524567), m.FormError)
    End Sub
End Class
