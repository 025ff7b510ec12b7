Namespace Charting
Partial Module RunTester

    ''' <summary>
    ''' The two-sample T² as a one-sample T² of the mean difference: Groups(1) and (2) are the
    ''' samples, Groups(0) holds the pooled covariance (divisor N1 + N2 - 2). The difference group
    ''' has N1 + N2 - 1 cases and covariance pooled * (1/N1 + 1/N2) * (N1 + N2 - 1), so the
    ''' one-sample routines give T² = N1*N2/(N1+N2) * d' inv(S) d on N1 + N2 - 2 degrees of freedom.
    ''' </summary>
    Private Function DifferenceGroup(ByVal order As Integer, ByRef groups() As StatTypes.T2GroupType) As StatTypes.T2GroupType
        Dim g As StatTypes.T2GroupType
        Dim i, j As Integer
        Dim scale As Double
        g.N = groups(1).N + groups(2).N - 1
        g.Mean = New Double(order) {}
        g.Vc = New Double(order, order) {}
        g.Ss = New Double(order, order) {}
        If groups(1).N < 1 Or groups(2).N < 1 Then
            g.N = 0
            Return g
        End If
        scale = (1.0 / groups(1).N + 1.0 / groups(2).N) * g.N
        For i = 1 To order
            g.Mean(i) = groups(1).Mean(i) - groups(2).Mean(i)
            For j = 1 To order
                g.Vc(i, j) = groups(0).Vc(i, j) * scale
            Next j
        Next i
        Return g
    End Function

    ''' <summary>The overall two-sample T², its degrees of freedom and upper-tail probability.</summary>
    Public Sub ComputeTwoSampleT2(ByRef order As Integer, ByRef groups() As StatTypes.T2GroupType, ByRef results As StatTypes.ItemRecord)
        Dim g As StatTypes.T2GroupType = DifferenceGroup(order, groups)
        HotellingT2Analysis.ComputeGroupT2(order, g, results)
    End Sub

    ''' <summary>The T² of the neighbouring differences of the mean-difference vector.</summary>
    Public Sub ComputeNeighbourDifferenceT2(ByRef order As Integer, ByRef groups() As StatTypes.T2GroupType, ByRef results As StatTypes.ItemRecord)
        Dim g As StatTypes.T2GroupType = DifferenceGroup(order, groups)
        HotellingT2Analysis.ComputeDifferenceT2(order, g, results)
    End Sub

    ''' <summary>
    ''' Per variable: the change in T² when it is left out and its probability, its own T² and
    ''' scaled t (options(1..order)).
    ''' </summary>
    Public Sub ComputeProbabilities(ByRef order As Integer, ByRef groups() As StatTypes.T2GroupType, ByRef results As StatTypes.ItemRecord, ByRef options() As StatTypes.ItemRecord)
        Dim g(0) As StatTypes.T2GroupType
        g(0) = DifferenceGroup(order, groups)
        HotellingT2Analysis.ComputeLeaveOneOutT2(order, g, results, options)
    End Sub

    ''' <summary>
    ''' Permutation probability of the overall T²: with PermutationCount draws (none when 0) the
    ''' group labels of the entries are shuffled and the T² recomputed; the observed data count as
    ''' one draw. Results.PermPValues(0) is the share of draws with a T² at least the observed one.
    ''' </summary>
    Public Sub ComputePermutationProbability(ByRef context As StatTypes.AnalysisContext, ByRef entries() As StatTypes.GroupEntry, ByRef panel As BRAVATRO.PanelFrm)
        Dim i, j, k, draw, tmp As Integer
        Dim labels() As Integer
        Dim groups() As StatTypes.T2GroupType
        Dim drawn As StatTypes.ItemRecord
        Dim d() As Double

        If context.PermutationCount = 0 Then Exit Sub
        ReDim labels(context.ObsCount)
        For i = 1 To context.ObsCount
            labels(i) = entries(i).Gr
        Next i
        ReDim context.Results.PermPValues(0)
        ReDim context.Results.PermTotals(0)
        context.Results.PermPValues(0) = 1.0
        context.Results.PermTotals(0) = 1.0
        For draw = 2 To context.PermutationCount
            If (draw Mod 200 = 0) Then
                RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(965116) & draw)
                AppHelpers.Tick()
            End If
            For i = context.ObsCount To 2 Step -1
                j = CInt(Int(RandomSource.NextDouble() * i)) + 1
                tmp = labels(i) : labels(i) = labels(j) : labels(j) = tmp
            Next i
            ' Means and pooled sums of squares of the relabelled groups, as the setup forms them.
            ReDim groups(2)
            For k = 0 To 2
                groups(k).Mean = New Double(context.VarCount) {}
                groups(k).Vc = New Double(context.VarCount, context.VarCount) {}
            Next k
            For i = 1 To context.ObsCount
                groups(labels(i)).N += 1
                For j = 1 To context.VarCount
                    groups(labels(i)).Mean(j) += entries(i).Values(j)
                Next j
            Next i
            For k = 1 To 2
                For j = 1 To context.VarCount
                    If groups(k).N > 0 Then groups(k).Mean(j) /= groups(k).N
                Next j
            Next k
            ReDim d(context.VarCount)
            For i = 1 To context.ObsCount
                For j = 1 To context.VarCount
                    d(j) = entries(i).Values(j) - groups(labels(i)).Mean(j)
                Next j
                For j = 1 To context.VarCount
                    For k = 1 To context.VarCount
                        groups(0).Vc(j, k) += d(j) * d(k) / (context.ObsCount - 2)
                    Next k
                Next j
            Next i
            drawn = New StatTypes.ItemRecord
            ComputeTwoSampleT2(context.VarCount, groups, drawn)
            If drawn.T2Value <> -1.7E+308 Then
                context.Results.PermTotals(0) += 1.0
                If context.Results.T2Value <= drawn.T2Value Then context.Results.PermPValues(0) += 1.0
            End If
        Next draw
        context.Results.PermPValues(0) = context.Results.PermPValues(0) / context.Results.PermTotals(0)
    End Sub

End Module
End Namespace
