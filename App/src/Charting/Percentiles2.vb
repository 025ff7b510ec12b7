' Computes sample percentiles from data held in 1-based arrays, using five numbered definitions
' that share one scheme. Types 1, 2, 4 and 5 turn p into a fractional position (p*(n+1) for type
' 1, p*n otherwise) and split it into a lower index, an upper index and an interpolation fraction.
' Type 3 rounds p*n to the nearest position. The overloads differ in how a position reaches the
' data: through a rank array, through weights handed to StatisticsFunctions.Rank, directly into y,
' or through a cumulative count array searched with StatisticsFunctions.FindCountIndex.
' FillPercentiles drives the unweighted path for a list of probabilities, two helpers return the
' spread between the 75th and 25th percentiles, and a type outside 1 to 5 matches no case and
' yields 0.
Namespace Charting
Friend Module Percentiles2
    ''' <summary>
    ''' Values are read as y(r(i)) with i from 1 to n, so r maps a 1-based rank to an index into y.
    ''' For n=10 and p=0.25, type 1 gives position 2.75, ranks 2 and 3 and fraction 0.75, so the
    ''' result is 0.25*y(r(2))+0.75*y(r(3)); type 2 gives position 2.5 and weights the same two
    ''' ranks equally.
    ''' </summary>
    Public Function ComputeQuantile(ByVal quantileType As Integer, ByVal p As Double, ByVal n As Integer, ByVal y() As Double, ByVal r() As Integer) As Double
        Dim ts As Double
        Dim j As Double, g As Double
        Dim Result As Double

        Result = 0.0

        ts = n

        Select Case quantileType
            Case 1, 2, 4, 5
                If quantileType = 1 Then
                    ts = p * (ts + 1)
                    ' Caps type 1 positions past the last rank, so a p near 1 returns the largest
                    ' value instead of reading beyond n.
                    If ts > n Then ts = n
                Else
                    ts = p * ts
                End If
                j = Fix(ts)
                ' A position below 1 uses rank 1 for both ends; the fraction then comes out
                ' negative and is cleared to 0 below, so position 0.5 returns the value at rank 1.
                If j < 1 Then
                    j = 1
                    g = 1
                Else
                    g = j + 1
                    ' Keeps the upper rank inside 1..n when the position lands on n, so both ends
                    ' read the last value.
                    If g > n Then g = n
                End If
                Dim ij As Integer, ig As Integer
                ij = CInt(j)
                ig = CInt(g)
                ' From here j is reused as the fractional part of the position, which decides
                ' between the lower value, the upper value and interpolation.
                j = ts - j
                If j < 0 Then j = 0
                Select Case quantileType
                    Case 4
                        ' Type 4 returns the lower value only on an exact integer position and
                        ' otherwise steps up, so position 2.5 returns y(r(3)).
                        If j = 0 Then
                            Result = y(r(ij))
                        Else
                            Result = y(r(ig))
                        End If
                    Case 5
                        ' Type 5 averages the two neighbouring ranks on an exact integer position;
                        ' n=10 and p=0.2 give position 2 and the mean of y(r(2)) and y(r(3)).
                        ' Otherwise it takes the upper rank.
                        If j = 0 Then
                            Result = (y(r(ij)) + y(r(ig))) / 2
                        Else
                            Result = y(r(ig))
                        End If
                    Case Else
                        Result = (1 - j) * y(r(ij)) + j * y(r(ig))
                End Select

            Case 3
                ' //  Round
                j = Fix(p * ts + 0.5)
                If j < 1 Then j = 1
                If j > n Then j = n
                Dim ip As Integer
                ip = CInt(j)
                Result = y(r(ip))

        End Select

        Return Result

    End Function




    ''' <summary>
    ''' Follows the same position rules as the overload above, with iw as the length and j as the
    ''' rank array. When u is non-zero the position is scaled by w(iw) instead of iw. Only when u is
    ''' positive do the two ranks pass through StatisticsFunctions.Rank over w before lookup; with
    ''' u=0, w is not read at all.
    ''' </summary>
    Public Function ComputeQuantile(ByVal quantileType As Integer, ByVal p As Double, ByVal iw As Integer, ByVal y() As Double, ByVal j() As Integer, ByVal u As Integer, ByVal w() As Double) As Double
        Dim tn As Double
        Dim tp As Double
        Dim jj As Double, g As Double
        Dim j1 As Integer, g1 As Integer
        Dim nn As Integer, ip As Integer
        Dim Result As Double

        If u = 0 Then
            tn = iw
        Else
            tn = w(iw)
        End If

        Select Case quantileType
            Case 1, 2, 4, 5
                ' // These use dual indexes and interpolation

                If quantileType = 1 Then
                    tp = p * (tn + 1)
                    ' The cap compares against tn, which is w(iw) rather than a count whenever u
                    ' is non-zero.
                    If tp > tn Then tp = tn
                Else
                    tp = p * tn
                End If
                jj = Fix(tp)
                If jj < 1 Then
                    jj = 1
                    g = 1
                Else
                    g = jj + 1
                    If g > tn Then g = tn
                End If
                ' // Use custom functions that handle ties
                If u > 0 Then
                    j1 = StatisticsFunctions.Rank(iw, w, jj)
                    g1 = StatisticsFunctions.Rank(iw, w, g)
                    ' The value returned by Rank plus one, capped at iw, becomes the position
                    ' looked up through j, so neither end reads past iw whatever the weight total
                    ' was.
                    nn = j1 + 1
                    If nn > iw Then nn = iw
                    ip = g1 + 1
                    If ip > iw Then ip = iw
                Else
                    ' // This is the normal and faster way
                    nn = CInt(jj)
                    ip = CInt(g)
                End If

                ' From here jj holds the fractional part of the position, and it drives the type
                ' 4, type 5 and interpolation choices exactly as in the first overload.
                jj = tp - jj
                If jj < 0 Then jj = 0

                If quantileType = 4 Then
                    If jj = 0 Then
                        Result = y(j(nn))
                    Else
                        Result = y(j(ip))
                    End If
                ElseIf quantileType = 5 Then
                    If jj = 0 Then
                        Result = (y(j(nn)) + y(j(ip))) / 2
                    Else
                        Result = y(j(ip))
                    End If
                Else
                    Result = (1 - jj) * y(j(nn)) + jj * y(j(ip))
                End If

            Case 3
                ' //  Round
                jj = Fix(p * tn + 0.5)
                g = 1
                If jj < 1 Then jj = 1
                If jj > tn Then jj = tn

                ' // Use custom ranking functions to handle ties
                If u > 0 Then
                    j1 = StatisticsFunctions.Rank(iw, w, jj)
                    g1 = StatisticsFunctions.Rank(iw, w, g)
                    nn = j1 + 1
                    If nn > iw Then nn = iw
                    ip = g1 + 1
                    If ip > iw Then ip = iw
                Else
                    nn = CInt(jj)
                    ip = CInt(g)
                End If

                Result = y(j(nn))
        End Select

        Return Result

    End Function


    ''' <summary>
    ''' Uses the same position rules but reads y(1..n) directly with no rank array, so positions
    ''' index y as it stands. For example, n=4 and p=0.5 under type 2 give position 2.0 and fraction
    ''' 0, which returns y(2).
    ''' </summary>
    Public Function ComputeQuantileDirect(ByVal quantileType As Integer, ByVal p As Double, ByVal n As Integer, ByRef y() As Double) As Double
        Dim frac As Double, lo As Double, hi As Double
        Dim ilo As Integer, ihi As Integer
        Dim tn As Double = n
        Dim tp As Double
        Dim Result As Double

        Select Case quantileType
            Case 1, 2, 4, 5
                If quantileType = 1 Then
                    tp = p * (tn + 1)
                    If tp > tn Then tp = tn
                Else
                    tp = p * tn
                End If
                lo = Fix(tp)
                ' As above, a position below 1 reads y(1) for both ends, and the negative fraction
                ' is cleared to 0.
                If lo < 1 Then
                    lo = 1
                    hi = 1
                Else
                    hi = lo + 1
                    If hi > tn Then hi = tn
                End If
                ilo = CInt(lo)
                ihi = CInt(hi)
                frac = tp - lo
                If frac < 0 Then frac = 0

                If quantileType = 4 Then
                    If frac = 0 Then
                        Result = y(ilo)
                    Else
                        Result = y(ihi)
                    End If
                ElseIf quantileType = 5 Then
                    If frac = 0 Then
                        Result = (y(ilo) + y(ihi)) / 2
                    Else
                        Result = y(ihi)
                    End If
                Else
                    Result = (1 - frac) * y(ilo) + frac * y(ihi)
                End If

            Case 3
                ' //  Round
                lo = Fix(p * tn + 0.5)
                If lo < 1 Then lo = 1
                If lo > tn Then lo = tn
                ilo = CInt(lo)
                Result = y(ilo)
        End Select

        Return Result

    End Function


    Public Function ComputeQuartileDifference(ByRef first As Integer, ByRef last As Integer, ByRef y() As Double, ByRef counts() As Integer) As Double

        Dim Result As Double
        Dim j75 As Integer, k75 As Integer
        Dim p75 As Double, f25 As Double, f75 As Double
        Dim i25lo As Integer, i25hi As Integer, i75lo As Integer, i75hi As Integer
        Dim j25 As Integer, k25 As Integer
        Dim p25 As Double
        ' Item count of the slice, taken from the cumulative counts; first must be at least 1 so
        ' that counts(first-1) is a valid element.
        Dim N As Integer = counts(last) - counts(first - 1)

        ' Position (N-1)*0.25+1 runs from 1 to N. For N=10 it is 3.25, giving floor 3, ceiling 4
        ' and fraction 0.25; the 75th position is 7.75, with ranks 7 and 8 and fraction 0.75.
        p25 = (N - 1) * 0.25 + 1
        j25 = CInt(Int(p25))
        ' -(Int(-x)) is the ceiling of x, so on a whole position both ranks are equal.
        k25 = CInt(-(Int(-p25)))
        ' FindCountIndex receives a rank counted across the slice, and its result is used as the
        ' index into y for that rank.
        i25lo = StatisticsFunctions.FindCountIndex(first, last, counts, j25)
        i25hi = StatisticsFunctions.FindCountIndex(first, last, counts, k25)

        p75 = (N - 1) * 0.75 + 1
        j75 = CInt(Int(p75))
        k75 = CInt(-(Int(-p75)))
        i75lo = StatisticsFunctions.FindCountIndex(first, last, counts, j75)
        i75hi = StatisticsFunctions.FindCountIndex(first, last, counts, k75)

        f25 = p25 - j25
        f75 = p75 - j75

        Dim s25 As Double
        ' Fractions under 1e-10 count as zero, so rounding noise in p25 does not mix in a
        ' neighbouring value.
        If f25 > 0.0000000001 Then
            s25 = (1 - f25) * y(i25lo) + f25 * y(i25hi)
        Else
            s25 = y(i25lo)
        End If

        Dim s75 As Double
        If f75 > 0.0000000001 Then
            s75 = (1 - f75) * y(i75lo) + f75 * y(i75hi)
        Else
            s75 = y(i75lo)
        End If

        Result = s75 - s25
        Return Result

    End Function


    ''' <summary>
    ''' Reads y directly at positions 0.25*(n+1) and 0.75*(n+1), converted by CInt, which rounds
    ''' halves to even. For n=10 these are 2.75 and 8.25, giving y(8)-y(3); for n=5 they are 1.5 and
    ''' 4.5, giving y(4)-y(2).
    ''' </summary>
    Public Function ComputeInterquartileRange(ByRef n As Integer, ByRef y() As Double) As Double
        Dim Result As Double

        Select Case n
            ' With fewer than two values there is no spread, so the range is 0.
            Case 0, 1
                Result = 0.0
            Case Else
                Dim i75 As Integer = CInt(0.75 * (n + 1))
                If i75 < 1 Then i75 = 1
                If i75 > n Then i75 = n
                Dim i25 As Integer = CInt(0.25 * (n + 1))
                If i25 < 1 Then i25 = 1
                If i25 > n Then i25 = n
                Result = y(i75) - y(i25)
        End Select

        Return Result

    End Function


    ''' <summary>
    ''' Fills results(1..count) with the percentile of y through rank array r for each p(k). It
    ''' calls the weighted overload with u=0, so only n and r matter and the two-element w is never
    ''' read.
    ''' </summary>
    Public Sub FillPercentiles(ByRef n As Integer, ByRef y() As Double, ByRef r() As Integer, ByRef quantileType As Integer, ByRef count As Integer, ByRef p() As Double, ByRef results() As Double)
        Dim k As Integer
        Dim w(1) As Double

        For k = 1 To count
            ' Exact 0 and 1 bypass the position rules and return the values at the first and last
            ' rank directly.
            If p(k) = 1 Then
                results(k) = y(r(n))
            ElseIf p(k) = 0 Then
                results(k) = y(r(1))
            Else
                results(k) = ComputeQuantile(quantileType, p(k), n, y, r, 0, w)
            End If
        Next k

        Array.Clear(w, 0, w.Length)
    End Sub


    ''' <summary>
    ''' The position is measured against counts(n) as the total number of items, and each rank is
    ''' mapped back to an index into y(1..n) by FindCountIndex plus one, capped at n. For example,
    ''' if counts(n) is 10 and p=0.5 under type 2, position 5 gives ranks 5 and 6 and fraction 0.
    ''' </summary>
    Public Function ComputeRankedQuantile(ByRef quantileType As Integer, ByRef p As Double, ByRef n As Integer, ByRef y() As Double, ByRef counts() As Integer) As Double
        Dim frac As Double
        Dim lo As Integer, hi As Integer, rlo As Integer, rhi As Integer, ilo As Integer, ihi As Integer
        Dim tn As Double = counts(n)
        Dim tp As Double
        Dim Result As Double
        Dim first As Integer

        Select Case quantileType
            Case 1, 2, 4, 5
                If quantileType = 1 Then
                    tp = p * (tn + 1)
                    If tp > tn Then tp = tn
                Else
                    tp = p * tn
                End If
                lo = CInt(Fix(tp))
                If lo < 1 Then
                    lo = 1
                    hi = 1
                Else
                    hi = lo + 1
                    If hi > tn Then hi = CInt(tn)
                End If

                ' first is passed ByRef, so it is reset to 1 before each call; each search then
                ' starts from the first entry whatever an earlier call left in it.
                first = 1
                rlo = StatisticsFunctions.FindCountIndex(first, n, counts, lo)
                first = 1
                rhi = StatisticsFunctions.FindCountIndex(first, n, counts, hi)
                ' One is added to the returned index and the result is capped at n before y is
                ' read.
                ilo = 1 + rlo
                If ilo > n Then ilo = n
                ihi = 1 + rhi
                If ihi > n Then ihi = n

                frac = tp - lo
                If frac < 0 Then frac = 0

                If quantileType = 4 Then
                    If frac = 0 Then
                        Result = y(ilo)
                    Else
                        Result = y(ihi)
                    End If
                ElseIf quantileType = 5 Then
                    If frac = 0 Then
                        Result = (y(ilo) + y(ihi)) / 2
                    Else
                        Result = y(ihi)
                    End If
                Else
                    Result = (1 - frac) * y(ilo) + frac * y(ihi)
                End If

            Case 3
                ' //  Round
                hi = 1
                ' Rounds p times the total count to the nearest rank, clamps it to 1..total, then
                ' maps it to a value index as above.
                lo = CInt(Fix(p * tn + 0.5))
                If lo < 1 Then lo = 1
                If lo > tn Then lo = CInt(tn)

                first = 1
                rlo = StatisticsFunctions.FindCountIndex(first, n, counts, lo)
                first = 1
                rhi = StatisticsFunctions.FindCountIndex(first, n, counts, hi)
                ilo = 1 + rlo
                If ilo > n Then ilo = n
                ihi = 1 + rhi
                If ihi > n Then ihi = n

                Result = y(ilo)
        End Select

        Return Result

    End Function

End Module
End Namespace
