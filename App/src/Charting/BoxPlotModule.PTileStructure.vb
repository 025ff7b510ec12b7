' Holds the settings for a percentile box plot: a version number, a segment count, an outline
' line, a percent width and an array of segments. InitializeDefaults sets these to a fixed default
' layout, building each segment through LoadSeg and the outline through LineRenderer. Clone builds
' a separate copy of the whole structure. Segments stays Nothing until InitializeDefaults runs,
' and Clone accepts that state.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module BoxPlotModule
    Partial Public Structure PTileStructure
        Implements ICloneable
        Public Version As Integer
        Public NumSegments As Integer
        Public OutLine As ChartStructures.LineType

        Public PercentWidth As Integer
        Public Segments() As PTileSegmentStructure

        '******************************************************************************
        'InitializeDefaults
        'Set all of the values to their initial condition.
        '******************************************************************************
        Public Sub InitializeDefaults(ByVal formatSource As _ObjectFormatSource)
            Version = 0
            NumSegments = 15
            PercentWidth = 100


            LineRenderer.InitializeLine(_LineDirection.Vertical, Color.Black, OutLine)

            ' ReDim takes an upper bound, not a length, so NumSegments = 15 gives 16 entries
            ' (indices 0 to 15), which matches the sixteen LoadSeg calls below. Lowering
            ' NumSegments without removing calls would index past the end of the array.
            ReDim Segments(NumSegments)

            ' Segment 0 is type None with zeros. From segment 1 to segment 15 the third argument
            ' falls from 100 to 2. Up-pointing shapes sit near the top, a Diamond sits at 55, and
            ' down-pointing shapes sit near the bottom.
            LoadSeg(Segments(0), 1, 0, 0, _PtileSegType.None, formatSource, Color.White)
            LoadSeg(Segments(1), 1, 25, 100, _PtileSegType.TriangleUp, formatSource, Color.Blue)
            LoadSeg(Segments(2), 0, 25, 98, _PtileSegType.Rectangle, formatSource, Color.Purple)
            LoadSeg(Segments(3), 0, 60, 95, _PtileSegType.Rectangle, formatSource, Color.LimeGreen)
            LoadSeg(Segments(4), 1, 65, 90, _PtileSegType.TrapezoidUp, formatSource, Color.Green)
            LoadSeg(Segments(5), 0, 70, 85, _PtileSegType.Rectangle, formatSource, Color.Salmon)
            LoadSeg(Segments(6), 1, 70, 75, _PtileSegType.Rectangle, formatSource, Color.Red)
            LoadSeg(Segments(7), 0, 70, 65, _PtileSegType.Rectangle, formatSource, Color.Orange)
            LoadSeg(Segments(8), 1, 100, 55, _PtileSegType.Diamond, formatSource, Color.Yellow)
            LoadSeg(Segments(9), 1, 70, 45, _PtileSegType.Rectangle, formatSource, Color.Red)
            LoadSeg(Segments(10), 0, 70, 35, _PtileSegType.Rectangle, formatSource, Color.Red)
            LoadSeg(Segments(11), 1, 65, 25, _PtileSegType.TrapezoidDown, formatSource, Color.Green)
            LoadSeg(Segments(12), 0, 50, 15, _PtileSegType.Rectangle, formatSource, Color.Green)
            LoadSeg(Segments(13), 1, 25, 10, _PtileSegType.TriangleDown, formatSource, Color.Blue)
            LoadSeg(Segments(14), 0, 25, 5, _PtileSegType.Rectangle, formatSource, Color.Purple)
            LoadSeg(Segments(15), 0, 35, 2, _PtileSegType.Rectangle, formatSource, Color.Blue)

        End Sub


        ''' <summary>
        ''' Returns a boxed copy that callers cast back to PTileStructure. Structure fields go through their own
        ''' Clone and arrays are copied, so the copy shares nothing with the original.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As New PTileStructure
            With Copy
                .Version = Version
                .NumSegments = NumSegments
                .OutLine = DirectCast(OutLine.Clone(), ChartStructures.LineType)
                .PercentWidth = PercentWidth
                ' If InitializeDefaults has not run yet, the copy also keeps Nothing. Otherwise
                ' the array's Clone returns a new array of the same length, so resizing or
                ' replacing an entry in one array leaves the other unchanged.
                If Segments IsNot Nothing Then .Segments = DirectCast(Segments.Clone(), PTileSegmentStructure())
            End With
            Return Copy
        End Function
    End Structure
End Module
End Namespace
