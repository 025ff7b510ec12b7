Namespace Charting
Partial Module ContourRenderer

    ''' <summary>
    ''' Replaces the labels, row count and all points; any earlier XYZData is discarded.
    ''' </summary>
    Friend Sub FillRandomContourData(ByRef limits As ContourDataLimitsType, ByRef plotIn As ContourPlotInType)


        Dim Z, t As Double, i As Integer, u, n1, n2, n3 As Double


        'Reset the labels to their defaults
        Dim labels As ChartStructures.LabelSubstitutesType
        labels.SetDefaults()

        'Copy them to the structure
        plotIn.SPL.Labels = labels.Clone

        'Specify the number of rows of data
        plotIn.SPL.NumRows = limits.NumPoints

        ' ReDim gives indices 0 to NumRows; points fill 1 to NumPoints, so element 0 stays unused.
        ReDim plotIn.XYZData(plotIn.SPL.NumRows)

        'Determine the range of X and Y and Z
        n1 = Math.Abs(limits.XMax - limits.XMin)
        n2 = Math.Abs(limits.YMax - limits.YMin)
        n3 = Math.Abs(limits.ZMax - limits.ZMin)

        'Generate the points
        For i = 1 To limits.NumPoints

            t = RandomSource.NextValue() * n1 + limits.XMin
            ' CInt rounds halves to even, so 2.5 becomes 2 and 3.5 becomes 4.
            If (limits.XIntsOnly) Then t = CInt(t)
            plotIn.XYZData(i).X = t

            u = RandomSource.NextValue() * n2 + limits.YMin
            If (limits.YIntsOnly) Then u = CInt(u)
            plotIn.XYZData(i).Y = u

            Z = RandomSource.NextValue() * n3 + limits.ZMin
            If (limits.ZIntsOnly) Then Z = CInt(Z)
            plotIn.XYZData(i).Z = Z

        Next i


    End Sub

End Module
End Namespace
