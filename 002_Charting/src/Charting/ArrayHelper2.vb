Namespace Charting
''' <summary>Allocation of the Weibull tables: the rows of a life table with their survival and
''' hazard limits, and the matrices of a Weibull fit.</summary>
Module ArrayHelper2

    ''' <summary>Sizes rows to 1..numRows; each row gets the four survival and four hazard
    ''' limits (1 to 4) that the survival table fills.</summary>
    Public Sub DimWeibullTable(ByVal numRows As Integer, ByRef rows() As StatisticalRecords.WeibullRowType)
        ReDim rows(numRows)
        For i As Integer = 0 To numRows
            ReDim rows(i).SurvivalCL(4)
            ReDim rows(i).Hazard(4)
        Next
    End Sub

    ''' <summary>Allocates the matrices of a Weibull fit (up to three parameters: scale, shape,
    ''' threshold) and the best-likelihood record of its search.</summary>
    Public Sub InitParms(ByRef parms As StatisticalRecords.WeibullParmsType)
        ReDim parms.Vc(3, 3)
        ReDim parms.Vc1(3, 3)
        ReDim parms.B(3, 3)
        ReDim parms.F2Int(2, 2)
        ReDim parms.F3Int(3, 3)
        ReDim parms.MxLike.B(3)
        parms.MxLike.Likelihood = -1.7E+308
    End Sub

End Module
End Namespace
