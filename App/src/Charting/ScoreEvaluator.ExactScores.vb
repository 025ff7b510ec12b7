Option Strict Off
Option Explicit On

Namespace Charting
    Partial Module ScoreEvaluator

        ''' <summary>
        ''' The expected cells of ReportWriter3.ComputeOddsRatioLimits' table at the odds ratio
        ''' Var0 (as UpdateExpectedCells): Wert0 the first cell, Wert1 the rest of row 1, Wert2 the
        ''' rest of column 1, Wert the last, Wert22 the quadratic's linear term and Wert21 the root
        ''' of its discriminant.
        ''' </summary>
        Public Sub ComputeExpectedCells(ByRef state As Network.IterationState)
            ExpectedFirstCell(state.Total1, state.Col1, state.Total, state.Var0, state.Wert22, state.Wert21, state.Wert0)
            state.Wert1 = state.Total1 - state.Wert0
            state.Wert2 = state.Col1 - state.Wert0
            state.Wert = state.Total - state.Total1 - state.Col1 + state.Wert0
        End Sub

        ''' <summary>
        ''' The exact unconditional probability at the nuisance proportion x (p2): kind 1, the
        ''' only kind the callers use, sums the probabilities of the tables with score's row sizes
        ''' that are at least as extreme as the observed one under score's TType and Delta, Ratio
        ''' or OddsRatio (HypothesisTests.AccumulateScoreInterval), into RSum; DY is the observed
        ''' table's score statistic.
        ''' </summary>
        Public Sub EvaluateScore(ByVal kind As Integer, ByVal x As Double, ByRef score As StatTypes.P2ScoreType)
            Dim total As Double
            Dim z As Double
            HypothesisTests.AccumulateScoreInterval(x, score, total, z)
            score.RSum = total
            score.DY = z
        End Sub

        ''' <summary>
        ''' The exact unconditional test of p1 - p2 = delta for score's table: stat is the score
        ''' statistic and prob the largest probability of the tables at least as extreme, over
        ''' NumBins nuisance values of p2 spread over [low, high] (at least two). score itself is
        ''' left as it was.
        ''' </summary>
        Public Sub Evaluate(ByVal delta As Double, ByRef score As StatTypes.P2ScoreType, ByVal low As Double, ByVal high As Double, ByRef stat As Double, ByRef prob As Double)
            Dim trial As StatTypes.P2ScoreType = CType(score.Clone(), StatTypes.P2ScoreType)
            trial.TType = 1
            trial.Delta = delta
            Dim points As Integer = Math.Max(score.NumBins, 2)
            prob = 0
            Dim i As Integer
            For i = 0 To points - 1
                Dim x As Double = low + (high - low) * i / (points - 1)
                EvaluateScore(1, x, trial)
                If trial.RSum > prob Then prob = trial.RSum
                stat = trial.DY
            Next i
            prob = Math.Min(prob, 1)
        End Sub

    End Module
End Namespace
