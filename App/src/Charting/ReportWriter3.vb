' Computes nine test statistics and p-values for a 2x2 table held in a NumericRecord, working on a
' clone that TableUtil.CompleteTable fills in. There are three groups of three slots: a log odds
' ratio z-test (1–3), the same ratio over an alternative standard error (4–6), and an exact test
' on the first cell (7–9). Within each group the slots hold the two-sided result and then two
' one-sided results.
Namespace Charting
Partial Friend Module ReportWriter3
    Public Sub ComputeBounds(ByRef data As PlotData.NumericRecord, ByRef statistics() As Double, ByRef probabilities() As Double)
            Dim sumDiagonal As Double
            Dim sumOffDiagonal As Double
            Dim productDiagonal As Double
            Dim productOffDiagonal As Double
            Dim index As Integer

            Dim count As Integer = 9

            ' The arrays are indexed 0 to 9, and index 0 is never written; results live in 1 to 9.
            ReDim statistics(count), probabilities(count)

            Dim table As PlotData.NumericRecord
            table = CType(data.Clone(), PlotData.NumericRecord)

            TableUtil.CompleteTable(table)

            For index = 1 To count
                ' -1.7E+308 marks a slot as not computed, and all nine keep it unless every cell
                ' is positive.
                statistics(index) = -1.7E+308
                probabilities(index) = -1.7E+308
            Next index

            ' All four cells must be positive so the logarithm and the reciprocals below are
            ' finite.
            If table.Measure22 > 0 And table.Measure23 > 0 And table.Measure21 > 0 And table.Measure24 > 0 Then
                Dim logOddsRatio As Double
                Dim standardError As Double

                ' Log of (a·d)/(b·c); for cells 10, 5, 4, 8 this is log(80/20) ≈ 1.386.
                logOddsRatio = Math.Log(Math.Abs(table.Measure21 * table.Measure24 / (table.Measure22 * table.Measure23)))
                ' For the same cells this is sqrt(0.1+0.2+0.25+0.125) ≈ 0.822, which gives z ≈
                ' 1.687.
                standardError = Math.Sqrt(Math.Abs(1 / table.Measure21 + 1 / table.Measure22 + 1 / table.Measure23 + 1 / table.Measure24))
                If standardError > 0 Then
                    statistics(1) = logOddsRatio / standardError
                    probabilities(1) = 2 * MathHelper2.NormalCdf(-Math.Abs(statistics(1)))

                    statistics(2) = statistics(1)
                    statistics(3) = statistics(1)
                    probabilities(2) = MathHelper2.NormalCdf(statistics(2))
                    probabilities(3) = 1 - probabilities(2)
                End If

                '      Calculate standardized test statistics.
                sumDiagonal = table.Measure21 + table.Measure24
                sumOffDiagonal = table.Measure23 + table.Measure22
                productDiagonal = table.Measure21 * table.Measure24
                productOffDiagonal = table.Measure23 * table.Measure22
                standardError = sumDiagonal / (2 * productDiagonal) + (sumDiagonal * productOffDiagonal + sumOffDiagonal * productDiagonal) / (2 * productDiagonal * productOffDiagonal) + sumOffDiagonal * productOffDiagonal / (2 * productOffDiagonal * productOffDiagonal)
                standardError = Math.Sqrt(Math.Abs(standardError))
                statistics(4) = logOddsRatio / standardError
                probabilities(4) = 2 * MathHelper2.NormalCdf(-Math.Abs(statistics(4)))
                statistics(5) = statistics(4)
                statistics(6) = statistics(4)
                probabilities(5) = MathHelper2.NormalCdf(statistics(5))
                probabilities(6) = 1 - probabilities(5)

                Dim cell11 As Double
                Dim cell12 As Double
                Dim cell21 As Double
                Dim cell22 As Double
                ' Int truncates, so 10.7 becomes 10, because the exact test needs whole counts.
                cell11 = Int(table.Measure21)
                cell12 = Int(table.Measure22)
                cell21 = Int(table.Measure23)
                cell22 = Int(table.Measure24)

                ' The first row total, the second row total, the first column total and the
                ' observed first cell determine the table; ExactProbability writes its Probability
                ' field.
                Dim exact As TestResultTypes.EvalPoint
                exact.RowTotal1 = cell11 + cell12
                exact.RowTotal2 = cell21 + cell22
                exact.ColumnTotal1 = cell11 + cell21
                exact.CellValue = cell11
                exact.Tail = 0
                exact.Weight = 1

                TableUtil.ExactProbability(exact)

                statistics(7) = cell11
                probabilities(7) = exact.Probability

                ' The same struct is reused, with Tail switched to request the other tail.
                exact.Tail = 1
                exact.Weight = 1

                TableUtil.ExactProbability(exact)

                statistics(8) = cell11
                probabilities(8) = exact.Probability

                statistics(9) = cell11
                ' Twice the smaller one-sided p; for example 0.7 and 0.6 give 1.2, which is capped
                ' at 1.
                probabilities(9) = 2 * MathHelper.Minimum(probabilities(7), probabilities(8))
                If probabilities(9) > 1 Then
                    probabilities(9) = 1
                End If
            End If

    End Sub

End Module
End Namespace
