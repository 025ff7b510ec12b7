''' <summary>
''' Parameter records that the power reports read (the one-proportion records, which App's power
''' procedures use too, are App's PassTypes).
''' </summary>
Module PassTypes

    ''' <summary>Settings of a two-sample power run that its reports read.</summary>
    Public Structure PassP2Type
        Public UseR As PASS_15.Enums._UseRType
        Public SolveFor As Integer
        Public MaxNExactPower As Integer
        Public CalcApproxPower As Integer
        Public ApproxUsedForExact As Integer
    End Structure

    ''' <summary>The normality tests of the normality procedure.</summary>
    Public Structure NormalityTestType
        Public NumTests As Integer
        Public NTest() As Integer
    End Structure

    ''' <summary>Parameters of a sequential procedure; nothing reads a member yet.</summary>
    Public Class SequentialParmsType
    End Class

End Module
