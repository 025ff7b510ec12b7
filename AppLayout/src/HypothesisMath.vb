''' <summary>
''' Turns one column of a numeric table into the inputs for comparing two means, then finds the
''' critical region and the power and beta of the test. A row loader reads the means, standard
''' deviations, alpha, target power and two sample-size entries from a column. It derives n1, n2 and
''' the standard error, then calls ComputeCriticalBounds for a critical value or a pair of bounds.
''' ComputePower takes those bounds with the same standard error and gets power and beta from a
''' normal or noncentral t CDF. options.TailType is the shared switch: 1 and 2 are one-sided and any
''' other value is two-sided.
''' </summary>
Friend Module HypothesisMath
    ''' <summary>
    ''' Needs criticalValue (TailType 1 or 2) or lowerBound and upperBound (other tails), plus
    ''' standardError, already set, as ComputeCriticalBounds leaves them; writes noncentrality,
    ''' zValue or lowerZ/upperZ, power and beta.
    ''' </summary>
    Public Sub ComputePower( _
            ByRef testType As Integer, _
            ByRef mean1 As Double, _
            ByRef mean2 As Double, _
            ByRef degreesOfFreedom As Double, _
            ByRef n1 As Double, _
            ByRef n2 As Double, _
            ByRef noncentrality As Double, _
            ByRef sd1 As Double, _
            ByRef sd2 As Double, _
            ByRef zValue As Double, _
            ByRef criticalValue As Double, _
            ByRef lowerBound As Double, _
            ByRef upperBound As Double, _
            ByRef standardError As Double, _
            ByRef power As Double, _
            ByRef beta As Double, _
            ByRef lowerZ As Double, _
            ByRef upperZ As Double, _
            ByRef options As SharedTypes.LargeOptionsType)

        Dim varianceTerm2 As Double
        Dim meanA As Double
        Dim varianceSum As Double
        Dim meanB As Double
        Dim cdfLower As Double
        Dim cdfUpper As Double


        meanA = mean1
        meanB = mean2
        ' Equal means are pushed apart by 1E-10 times the summed deviations, so with sd1 = 2 and
        ' sd2 = 3 meanB becomes meanA + 5E-10; if both deviations are zero the means stay equal.
        If meanA - meanB = 0.0# Then
            meanB = meanA + (1.0E-10 * (sd1 + sd2))
        End If


        ' testTypes 1 and 2 zero the noncentrality and leave degreesOfFreedom as passed in.
        Select Case testType

            Case 1
                noncentrality = 0.0#

            Case 2
                noncentrality = 0.0#

            Case 3
                degreesOfFreedom = n1 + n2 - 2.0#
                ' Pooled form built from sd1 alone: a difference of 1 with sd1 = 2 and n1 = n2 = 8
                ' gives 1 / (2 * 0.5) = 1 on 14 degrees of freedom.
                noncentrality = (meanA - meanB) / (sd1 * System.Math.Sqrt(1.0# / n1 + 1.0# / n2))


            Case Else
                Dim varianceTerm1 As Double
                varianceTerm1 = (sd1 * sd1) / n1
                varianceTerm2 = (sd2 * sd2) / n2
                varianceSum = varianceTerm1 + varianceTerm2
                noncentrality = (meanA - meanB) / System.Math.Sqrt(varianceSum)
                ' Welch-Satterthwaite degrees of freedom, S squared over the sum of v squared over
                ' (n - 1); with v1 = v2 = 1 and n1 = n2 = 4 this is 2 / (2/3) * 2 = 6, and a group
                ' of size 1 divides by zero.
                degreesOfFreedom = varianceSum / (((varianceTerm1 * varianceTerm1) / (n1 - 1.0#)) + ((varianceTerm2 * varianceTerm2) / (n2 - 1.0#))) * varianceSum

        End Select

        Select Case options.TailType

            ' The CDF at zValue is the acceptance probability: beta in tail 1, power in tail 2.
            Case 1
                ' Distance of the critical value from the mean difference in standard-error units,
                ' shifted by the noncentrality: criticalValue 2, difference 1, standardError 0.5
                ' and noncentrality 0 give zValue 2.
                zValue = ((criticalValue - (meanA - meanB)) / standardError) + noncentrality
                If options.UseNormal <> 0 Then
                    beta = DistributionFunctions.NormalCdf(zValue)
                Else
                    beta = DistributionFunctions.NoncentralTCdf(zValue, degreesOfFreedom, noncentrality)
                End If
                power = 1.0# - beta

            Case 2
                zValue = ((criticalValue - (meanA - meanB)) / standardError) + noncentrality
                If options.UseNormal <> 0 Then
                    power = DistributionFunctions.NormalCdf(zValue)
                Else
                    power = DistributionFunctions.NoncentralTCdf(zValue, degreesOfFreedom, noncentrality)
                End If
                beta = 1.0# - power

            Case Else
                ' Two-sided case: beta is the CDF mass between the two shifted bounds, and power
                ' is what lies outside them.
                upperZ = (upperBound - (meanA - meanB)) / standardError + noncentrality
                lowerZ = (lowerBound - (meanA - meanB)) / standardError + noncentrality
                ' Swapping keeps lowerZ at most upperZ, so for an increasing CDF beta = cdfUpper -
                ' cdfLower is never negative even when standardError is negative.
                If upperZ < lowerZ Then
                    NumericConverter.Swap(upperZ, lowerZ)
                End If
                If options.UseNormal <> 0 Then
                    cdfLower = DistributionFunctions.NormalCdf(lowerZ)
                    cdfUpper = DistributionFunctions.NormalCdf(upperZ)
                Else
                    cdfLower = DistributionFunctions.NoncentralTCdf(lowerZ, degreesOfFreedom, noncentrality)
                    cdfUpper = DistributionFunctions.NoncentralTCdf(upperZ, degreesOfFreedom, noncentrality)
                End If
                beta = cdfUpper - cdfLower
                power = 1.0# - beta

        End Select

    End Sub


    ''' <summary>
    ''' Needs standardError already set, since every output bound is the quantile scaled by it;
    ''' writes tailAlpha, and in t mode also degreesOfFreedom.
    ''' </summary>
    Public Sub ComputeCriticalBounds( _
            ByRef alpha As Double, _
            ByRef tailAlpha As Double, _
            ByRef n1 As Double, _
            ByRef n2 As Double, _
            ByRef degreesOfFreedom As Double, _
            ByRef criticalValue As Double, _
            ByRef lowerBound As Double, _
            ByRef upperBound As Double, _
            ByRef sd1 As Double, _
            ByRef sd2 As Double, _
            ByRef standardError As Double, _
            ByRef options As SharedTypes.LargeOptionsType)

        Dim quantile As Double
        Dim varianceTerm1 As Double
        Dim varianceTerm2 As Double
        Dim varianceSum As Double

        ' Probability at which the quantile is taken: alpha = 0.05 gives 0.95 for tail 1, 0.05 for
        ' tail 2, and 0.025 for any other tail.
        Select Case options.TailType

            Case 1
                tailAlpha = 1.0# - alpha

            Case 2
                tailAlpha = alpha

            Case Else
                tailAlpha = alpha / 2.0#

        End Select

        If options.UseNormal <> 0 Then
            quantile = DistributionFunctions.NormalInverse(tailAlpha)
        Else
            ' degreesOfFreedom is only recomputed on the t path; in normal mode it keeps whatever
            ' value the caller passed.
            If options.EqualVariances <> 0 Then
                degreesOfFreedom = n1 + n2 - 2.0#
            Else
                varianceTerm1 = (sd1 * sd1) / n1
                varianceTerm2 = (sd2 * sd2) / n2
                varianceSum = varianceTerm1 + varianceTerm2
                degreesOfFreedom = varianceSum / (((varianceTerm1 * varianceTerm1) / (n1 - 1.0#)) + ((varianceTerm2 * varianceTerm2) / (n2 - 1.0#))) * varianceSum
            End If
            quantile = DistributionFunctions.InverseT(tailAlpha, degreesOfFreedom)
        End If

        Select Case options.TailType

            Case 1, 2
                ' Both one-sided tails store a single cutoff: a quantile q with standardError 0.5
                ' gives criticalValue 0.5q.
                criticalValue = quantile * standardError

            Case Else
                ' The two bounds are mirror images about zero; the swap orders them whatever the
                ' quantile's sign, so a quantile of -2 with standardError 0.5 ends as lowerBound
                ' -1 and upperBound 1.
                upperBound = quantile * standardError
                lowerBound = -quantile * standardError
                If lowerBound > upperBound Then NumericConverter.Swap(lowerBound, upperBound)

        End Select

    End Sub

    ''' <summary>
    ''' Loads one column with options.TailType used as it already stands, then fills the standard
    ''' error and critical bounds for that column.
    ''' </summary>
    Public Sub LoadRowWithoutDirection( _
            ByRef errorCode As Integer, _
            ByRef warningCode As Integer, _
            ByRef column As Integer, _
            ByRef searchResult1 As Double, _
            ByRef searchResult2 As Double, _
            ByRef mean1 As Double, _
            ByRef mean2 As Double, _
            ByRef sd1 As Double, _
            ByRef sd2 As Double, _
            ByRef alpha As Double, _
            ByRef targetPower As Double, _
            ByRef n1 As Double, _
            ByRef n2 As Double, _
            ByRef data As Double(,), _
            ByRef sampleSizeFactor As Double, _
            ByRef standardError As Double, _
            ByRef beta As Double, _
            ByRef degreesOfFreedom As Double, _
            ByRef criticalValue As Double, _
            ByRef lowerBound As Double, _
            ByRef upperBound As Double, _
            ByRef options As SharedTypes.LargeOptionsType)

        Dim tailAlpha As Double
        Dim work As Double

        errorCode = 0
        warningCode = 0
        ' Row layout: 1 and 2 are the means, 3 and 4 the deviations, 5 alpha, 6 target power, and
        ' 7 and 8 sample-size entries read according to SampleSizeMode.
        mean1 = data(1, column)
        mean2 = data(2, column)
        sd1 = data(3, column)
        sd2 = data(4, column)
        alpha = data(5, column)
        targetPower = data(6, column)


        ' Mode 0 scales both entries by sampleSizeFactor; mode 1 multiplies the rounded n1 by the
        ' row-8 ratio, so 10 with factor 2 and ratio 1.5 gives 20 and 30; mode 2 treats row 7 as a
        ' total and row 8 as the percent in group 1, so 50 and 30 give 15 and 35.
        Select Case options.SampleSizeMode

            Case 0

                work = data(7, column) * sampleSizeFactor
                n1 = NumericConverter.RoundValue(work)
                ' Flooring n1 at 1 keeps 1 / n1 finite in the standard error.
                If n1 < 1.0# Then n1 = 1.0#

                work = data(8, column) * sampleSizeFactor
                n2 = NumericConverter.RoundValue(work)

            Case 1

                work = data(7, column) * sampleSizeFactor
                n1 = NumericConverter.RoundValue(work)
                If n1 < 1.0# Then n1 = 1.0#

                work = n1 * data(8, column)
                n2 = System.Math.Abs(NumericConverter.RoundValue(work))

            Case 2

                work = (NumericConverter.RoundValue(data(7, column)) * data(8, column)) / 100.0#
                n1 = System.Math.Abs(NumericConverter.RoundValue(work))
                If n1 < 1.0# Then n1 = 1.0#

                n2 = System.Math.Abs(data(7, column) - n1)


        End Select

        ' This floor applies to n2 after every mode, including a negative or zero row-8 entry in
        ' mode 0.
        If n2 < 1.0# Then n2 = 1.0#

        ' With equal variances only sd1 enters, so sd1 = 2 and n1 = n2 = 8 give standardError 1.
        If options.EqualVariances <> 0 Then
            standardError = sd1 * System.Math.Sqrt(1.0# / n1 + 1.0# / n2)
        Else
            standardError = System.Math.Sqrt((sd1 * sd1) / n1 + (sd2 * sd2) / n2)
        End If

        ' Target beta is the complement of the requested power, so 0.8 gives 0.2.
        beta = 1.0# - targetPower


        ' Must run after the standard error is set, because the critical value and bounds are
        ' scaled by it.
        ComputeCriticalBounds(alpha, tailAlpha, n1, n2, degreesOfFreedom, criticalValue, lowerBound, upperBound, sd1, sd2, standardError, options)

        ' Both search results are reset to SharedState.NegativeHuge each time a column is loaded.
        searchResult1 = SharedState.NegativeHuge
        searchResult2 = SharedState.NegativeHuge

    End Sub


    ''' <summary>
    ''' Same load as LoadRowWithoutDirection, but first sets options.TailType, and the change stays
    ''' in the caller's options because they are passed ByRef.
    ''' </summary>
    Public Sub LoadRowWithDirection( _
            ByRef errorCode As Integer, _
            ByRef warningCode As Integer, _
            ByRef column As Integer, _
            ByRef searchResult1 As Double, _
            ByRef searchResult2 As Double, _
            ByRef mean1 As Double, _
            ByRef mean2 As Double, _
            ByRef sd1 As Double, _
            ByRef sd2 As Double, _
            ByRef alpha As Double, _
            ByRef targetPower As Double, _
            ByRef n1 As Double, _
            ByRef n2 As Double, _
            ByRef data As Double(,), _
            ByRef sampleSizeFactor As Double, _
            ByRef standardError As Double, _
            ByRef beta As Double, _
            ByRef degreesOfFreedom As Double, _
            ByRef criticalValue As Double, _
            ByRef lowerBound As Double, _
            ByRef upperBound As Double, _
            ByRef options As SharedTypes.LargeOptionsType)

        Dim tailAlpha As Double
        Dim work As Double


        errorCode = 0
        warningCode = 0
        mean1 = data(1, column)
        mean2 = data(2, column)


        ' Up maps to tail 1, Down to tail 2 and TwoSided to tail 3; UpAndDown leaves TailType
        ' unchanged.
        If options.UseDirection = 1 Then

            Select Case options.AltHypoDirection

                Case PASS_15.Enums._AltHypoDirection2.Up
                    options.TailType = 1

                Case PASS_15.Enums._AltHypoDirection2.Down
                    options.TailType = 2

                Case PASS_15.Enums._AltHypoDirection2.TwoSided
                    options.TailType = 3

                Case PASS_15.Enums._AltHypoDirection2.UpAndDown

            End Select

        Else

            Select Case options.AltHypoType

                Case PASS_15.Enums._AltHypo2.OneSided
                    ' A one-sided test picks its tail from the means: mean1 above mean2 gives tail
                    ' 1, while equal or lower means give tail 2.
                    If mean1 > mean2 Then
                        options.TailType = 1
                    Else
                        options.TailType = 2
                    End If

                Case PASS_15.Enums._AltHypo2.TwoSided
                    options.TailType = 3

            End Select

        End If

        ' The remaining fields load after the tail is chosen, so the later ComputeCriticalBounds
        ' call sees the new TailType.
        sd1 = data(3, column)
        sd2 = data(4, column)
        alpha = data(5, column)
        targetPower = data(6, column)

        Select Case options.SampleSizeMode

            Case 0

                work = data(7, column) * sampleSizeFactor
                n1 = NumericConverter.RoundValue(work)
                If n1 < 1.0# Then n1 = 1.0#

                work = data(8, column) * sampleSizeFactor
                n2 = NumericConverter.RoundValue(work)

            Case 1

                work = data(7, column) * sampleSizeFactor
                n1 = NumericConverter.RoundValue(work)
                If n1 < 1.0# Then n1 = 1.0#

                work = n1 * data(8, column)
                n2 = System.Math.Abs(NumericConverter.RoundValue(work))

            Case 2

                work = (NumericConverter.RoundValue(data(7, column)) * data(8, column)) / 100.0#
                n1 = System.Math.Abs(NumericConverter.RoundValue(work))
                If n1 < 1.0# Then n1 = 1.0#

                n2 = System.Math.Abs(data(7, column) - n1)

        End Select

        If n2 < 1.0# Then n2 = 1.0#

        If options.EqualVariances <> 0 Then
            standardError = sd1 * System.Math.Sqrt(1.0# / n1 + 1.0# / n2)
        Else
            standardError = System.Math.Sqrt((sd1 * sd1) / n1 + (sd2 * sd2) / n2)
        End If

        beta = 1.0# - targetPower

        ' Reads the TailType chosen above, so a two-sided choice fills lowerBound and upperBound
        ' rather than criticalValue.
        ComputeCriticalBounds(alpha, tailAlpha, n1, n2, degreesOfFreedom, criticalValue, lowerBound, upperBound, sd1, sd2, standardError, options)

        searchResult1 = SharedState.NegativeHuge
        searchResult2 = SharedState.NegativeHuge

    End Sub

End Module
