Namespace Charting
Partial Module StatTypes

    ''' <summary>
    ''' The working state of a Hotelling T² analysis: VarCount variables and GroupCount groups
    ''' (Groups(0) the combined or only group), ObsCount observations, the variables, the overall
    ''' result and one result per variable, the number of permutation draws with their per-draw
    ''' flags and values, and the run status (for two groups: Groups(1) and (2) the samples,
    ''' Groups(0) pooled).
    ''' </summary>
    Public Structure AnalysisContext
        Dim VarCount As Integer
        Dim GroupCount As Integer
        Dim ObsCount As Integer
        Dim Status As Integer
        Dim Groups() As T2GroupType
        Dim Vars() As T2VarType
        Dim Overall As ItemRecord
        Dim VarResults() As ItemRecord
        Dim PermutationCount As Integer
        Dim RunFlags() As Integer
        Dim RunValues() As Double
        ' The two-sample T² setup (BootstrapLimits.ComputeT2Statistics) clears Uvn and sizes Vnv
        ' to VarCount; Results and Options hold its overall and per-variable results.
        Dim Uvn As Integer
        Dim Vnv() As Double
        Dim Results As ItemRecord
        Dim Options() As ItemRecord
    End Structure

    ''' <summary>One variable of a T² analysis: its name in the report.</summary>
    Public Structure T2VarType
        Dim Name As String
    End Structure

    ''' <summary>
    ''' One observation of a T² analysis: its row (obsIndex), the length of the run it belongs
    ''' to, its group (Gr) and its variable values Values(1..VarCount).
    ''' </summary>
    Public Structure GroupEntry
        Dim obsIndex As Integer
        Dim RunLength As Integer
        Dim Gr As Integer
        Dim Values() As Double
    End Structure

    ''' <summary>
    ''' A T² result: the statistic, its F degrees of freedom and upper-tail probability and the
    ''' mean vector tested; the T² of the neighbouring differences; for one variable, the change in
    ''' T² when it is left out and its probability, its own T² and scaled t; and the permutation
    ''' counts and probabilities (index 0 the overall T², then one per variable). -1.7E+308 marks
    ''' a value not computed.
    ''' </summary>
    Public Structure ItemRecord
        Dim T2Value As Double
        Dim PValue As Double
        Dim Df1 As Double
        Dim Df2 As Double
        Dim MeanVector() As Double
        Dim DiffT2Value As Double
        Dim DiffPValue As Double
        Dim DiffDf As Double
        Dim T2Change As Double
        Dim ChangePValue As Double
        Dim SingleT2Value As Double
        Dim SinglePValue As Double
        Dim SingleTValue As Double
        Dim InitialPValue As Double
        Dim InitialTotal As Double
        Dim PermPValues() As Double
        Dim PermTotals() As Double
        Dim DiffPermPValue As Double
        Dim DiffPermTotal As Double
    End Structure

End Module
End Namespace
