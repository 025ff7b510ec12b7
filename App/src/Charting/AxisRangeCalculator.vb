Imports System.Drawing.Imaging

Namespace Charting
''' <summary>
''' Axis scale conversions and the chart metafile: a value goes to the axis scale (Scale 2 is logarithmic to
''' the base LogBaseId + 2; other scales are linear) and back, transparency percentages become alpha values,
''' and each chart is drawn into a metafile recorded to its file.
''' </summary>
Partial Module AxisRangeCalculator

    ''' <summary>Scale value of the logarithmic axes.</summary>
    Private Const LogScale As Integer = 2

    ''' <summary>
    ''' Starts the metafile of a chart, recorded to fileName, at the resolution of the screen. Returns Nothing
    ''' when the file cannot be created; the caller then draws nothing.
    ''' </summary>
    Public Function CreateMetafile(ByVal fileName As String) As Metafile
        Try
            Using reference As New Bitmap(1, 1)
                Using g As Graphics = Graphics.FromImage(reference)
                    Dim hdc As IntPtr = g.GetHdc()
                    Try
                        Return New Metafile(fileName, hdc, EmfType.EmfPlusDual)
                    Finally
                        g.ReleaseHdc(hdc)
                    End Try
                End Using
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' A data value on the axis scale: on a log axis the logarithm to the base LogBaseId + 2 (-1.7E+308, the
    ''' missing value, for a value that is not positive), else the value itself. Missing values stay missing.
    ''' </summary>
    Public Function TransformValue(ByVal value As Double, ByVal scale As Integer, ByVal logBaseId As Integer) As Double
        If scale <> LogScale Or value = -1.7E+308 Then Return value
        If value <= 0 Then Return -1.7E+308
        Return Math.Log(value) / Math.Log(logBaseId + 2)
    End Function

    ''' <summary>The data value of a value on the axis scale: the inverse of TransformValue.</summary>
    Public Function AxisValue(ByVal value As Double, ByVal scale As Integer, ByVal logBaseId As Integer) As Double
        If scale <> LogScale Or value = -1.7E+308 Then Return value
        Return CDbl(logBaseId + 2) ^ value
    End Function

    ''' <summary>The alpha (255 opaque, 0 clear) of a transparency in percent (0 opaque, 100 clear).</summary>
    Public Function TransparencyToAlpha(ByVal transparency As Integer) As Integer
        Return Math.Max(0, Math.Min(255, CInt(255 * (100 - transparency) / 100)))
    End Function

    ''' <summary>True when value lies between the two bounds, given in either order.</summary>
    Public Function IsWithin(ByVal value As Double, ByVal bound1 As Double, ByVal bound2 As Double) As Boolean
        Return value >= Math.Min(bound1, bound2) And value <= Math.Max(bound1, bound2)
    End Function

    ''' <summary>A random value from low to high; with wholeNumbers, a whole number from low to high.</summary>
    Public Function RandomValue(ByVal low As Double, ByVal high As Double, ByVal wholeNumbers As Boolean) As Double
        If wholeNumbers Then
            Return Math.Min(high, Int(low + VBMath.Rnd() * (Int(high) - low + 1)))
        End If
        Return low + VBMath.Rnd() * (high - low)
    End Function

End Module
End Namespace
