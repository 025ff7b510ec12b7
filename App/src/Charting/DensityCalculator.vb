Namespace Charting
''' <summary>Density traces of the groups of a box-plot chart.</summary>
Module DensityCalculator

    ''' <summary>
    ''' Gaussian kernel density of each group (1 to numGroups) at trace.NumDensities points spread
    ''' evenly from trace.XMin to trace.XMax, into points(group, 1 to NumDensities). The kernel
    ''' width is trace.DensityPercent percent of that range, or trace.Wide when the percent is 0.
    ''' values(sortedIndex(i)) is the i-th smallest value and groups(i) its group (1 to n).
    ''' Also sets the largest density, where it lies, the sum of the densities and TraceDone.
    ''' </summary>
    Public Sub ComputeDensities(ByVal n As Integer, ByVal numGroups As Integer, ByVal values() As Double, ByVal sortedIndex() As Integer, ByVal groups() As Integer, ByRef points(,) As RangeDefinitions.DensityPoint, ByRef trace As ChartStructures.DensityTraceType)
        Dim numPoints As Integer = Math.Max(trace.NumDensities, 2)
        Dim range As Double = trace.XMax - trace.XMin
        Dim width As Double
        Dim counts(numGroups) As Integer
        Dim i, grp, j As Integer
        Dim x, z As Double

        trace.NumDensities = numPoints
        If trace.DensityPercent > 0 Then width = range * trace.DensityPercent / 100 Else width = trace.Wide
        ReDim points(numGroups, numPoints)
        trace.MaxDensity = 0
        trace.MaxXDensity = trace.XMin
        trace.DSum = 0
        If width <= 0 Then width = 1
        For i = 1 To n
            grp = groups(i)
            If grp >= 1 And grp <= numGroups Then counts(grp) += 1
        Next i
        For i = 1 To n
            grp = groups(i)
            If grp < 1 Or grp > numGroups Then Continue For
            For j = 1 To numPoints
                x = trace.XMin + range * (j - 1) / (numPoints - 1)
                z = (x - values(sortedIndex(i))) / width
                points(grp, j).U += Math.Exp(-0.5 * z * z) / (Math.Sqrt(2 * Math.PI) * width * counts(grp))
            Next j
        Next i
        For grp = 1 To numGroups
            For j = 1 To numPoints
                trace.DSum += points(grp, j).U
                If points(grp, j).U > trace.MaxDensity Then
                    trace.MaxDensity = points(grp, j).U
                    trace.MaxXDensity = trace.XMin + range * (j - 1) / (numPoints - 1)
                End If
            Next j
        Next grp
        trace.TraceDone = 1
    End Sub

End Module
End Namespace
