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

    ''' <summary>Survival table of group settings.CurrentGroup over its blocks (one per distinct time, as
    ''' BuildWeibullGroups makes them: BlockWeight the time, BlockMinimum the number at risk,
    ''' BlockVariance the events, BlockValues(code) the events of each code). Sets BlockMaximum to the
    ''' Kaplan-Meier survival after the time and, for each event code 1..EventCodeCount, BlockLower(code)
    ''' to the cumulative incidence, BlockUpper(code) to its delta-method variance and
    ''' BlockEstimates(code) / BlockErrors(code) to its upper and lower limits at the two-sided
    ''' significance level ConfidenceAlpha (kept in 0..1).</summary>
    Public Sub CalcSurvivalTable(ByRef settings As StatisticalRecords.ChartSettings, ByRef blocks() As StatisticalRecords.NumericBlock)
        Dim g As Integer = settings.CurrentGroup
        Dim codes As Integer = settings.EventCodeCount
        Dim z As Double = MathHelper2.InverseNormal(1 - settings.ConfidenceAlpha / 2)
        Dim idx(blocks.GetUpperBound(0)) As Integer
        Dim m As Integer = 0
        Dim b As Integer, j As Integer, c As Integer
        For b = 1 To blocks.GetUpperBound(0)
            If blocks(b).BlockIndex = g Then
                m += 1
                idx(m) = b
            End If
        Next
        Dim before(m) As Double 'survival just before each time
        Dim surv As Double = 1
        For j = 1 To m
            With blocks(idx(j))
                before(j) = surv
                If .BlockMinimum > 0 Then surv = surv * (1 - .BlockVariance / .BlockMinimum)
                .BlockMaximum = surv
                ReDim .BlockLower(codes)
                ReDim .BlockUpper(codes)
                ReDim .BlockEstimates(codes)
                ReDim .BlockErrors(codes)
            End With
        Next
        For c = 1 To codes
            Dim cif As Double = 0
            For j = 1 To m
                With blocks(idx(j))
                    If .BlockMinimum > 0 Then cif = cif + before(j) * .BlockValues(c) / .BlockMinimum
                    .BlockLower(c) = cif
                End With
            Next
            For j = 1 To m
                Dim f As Double = blocks(idx(j)).BlockLower(c)
                Dim v As Double = 0
                For k As Integer = 1 To j
                    With blocks(idx(k))
                        Dim n As Double = .BlockMinimum, d As Double = .BlockVariance, dc As Double = .BlockValues(c)
                        If n <= 0 Then Continue For
                        Dim gap As Double = f - .BlockLower(c)
                        If n > d Then v = v + gap * gap * d / (n * (n - d))
                        v = v + before(k) * before(k) * dc * (n - dc) / (n * n * n) - 2 * gap * before(k) * dc / (n * n)
                    End With
                Next
                With blocks(idx(j))
                    .BlockUpper(c) = v
                    .BlockEstimates(c) = Math.Min(1, f + z * Math.Sqrt(Math.Max(v, 0)))
                    .BlockErrors(c) = Math.Max(0, f - z * Math.Sqrt(Math.Max(v, 0)))
                End With
            Next
        Next
    End Sub

End Module
End Namespace
