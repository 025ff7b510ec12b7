Imports BRAVATRO.Enums._LineAddEnd
Imports BRAVATRO.Enums._LineDirection
Imports BRAVATRO.Enums._ObjectNumType
Namespace Charting
Partial Module ChartStructures

    Partial Public Structure BarType
        Implements ICloneable

        ''' <summary>
        ''' Fills every field from one delimited line. A line that is too short falls back to the
        ''' built-in blue bar instead.
        ''' </summary>
        Friend Sub ParseFields(ByVal c As String)
            Dim S() As String = {StringTable2.GetText(2624)}
            Dim i, Delim As Integer
            Dim DefaultFill As FillStructure

            ' Eight or fewer parts counts as an empty or older line. In that case no field is read
            ' from it, so a short line never leaves the bar half-parsed.
            Delim = LineParser.ParseFields(c, ReportSettings.BarDelimiter, S)
            If Delim <= 8 Then
                ' DefaultFill must be set up before the BasedOn call below, because it is passed
                ' in there. Otherwise the bar would get a zeroed fill.
                DefaultFill.BasedOn(Color.Blue)
                Me.BasedOn(0, Color.Blue.ToArgb, 0, 2, 1, DefaultFill, 0, 2, 10)
                Return
            End If
            ' i is incremented before each read, so Version comes from S(1). S(0) is never
            ' assigned to a field.
            i = 0
            i += 1 : Version = ColorConversion.ToDouble2(S(i))
            i += 1 : Active = ColorConversion.ToDouble2(S(i))
            i += 1 : BorderColor = ColorConversion.ToDouble2(S(i))
            i += 1 : BorderColorTransparency = ColorConversion.ToDouble2(S(i))
            i += 1 : BorderType = ColorConversion.ToDouble2(S(i))
            i += 1 : BorderWidth = ColorConversion.ToDouble2(S(i))
            i += 1 : Fill.Char2Object(S(i))
            i += 1 : FillTransparency = ColorConversion.ToDouble2(S(i))
            i += 1 : FillType = ColorConversion.ToDouble2(S(i))
            i += 1 : Width = ColorConversion.ToDouble2(S(i))

        End Sub

        ''' <summary>
        ''' The field order here is the contract with ParseFields. A new field must be appended at
        ''' the end of both methods, or saved lines will be read into the wrong fields.
        ''' </summary>
        Friend Function Serialize() As String
            Dim delim As String = ReportSettings.BarDelimiter
            Dim s As String = Version.ToString

            s &= delim & Active.ToString
            s &= delim & BorderColor.ToString
            s &= delim & BorderColorTransparency.ToString
            s &= delim & BorderType.ToString
            s &= delim & BorderWidth.ToString
            ' Fill takes up exactly one field, so its serialized text must not contain
            ' BarDelimiter. Otherwise every field after it would shift.
            s &= delim & Fill.Serialize
            s &= delim & FillTransparency.ToString
            s &= delim & FillType.ToString
            s &= delim & Width.ToString
            Return s

        End Function

        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' c starts with every field at its default value, so any field added to the structure
            ' but not listed here comes back zero in the copy.
            Dim c As BarType
            c.Version = Version
            c.Active = Active
            c.BorderColor = BorderColor
            c.BorderColorTransparency = BorderColorTransparency
            c.BorderType = BorderType
            c.BorderWidth = BorderWidth
            ' Fill is copied through its own Clone rather than assigned directly, so the copy is
            ' built the way FillStructure defines it.
            c.Fill = DirectCast(Fill.Clone, FillStructure)
            c.FillTransparency = FillTransparency
            c.FillType = FillType
            c.Width = Width
            Return c
        End Function
    End Structure

    <Serializable()> _
    Partial Structure BarWidthType
        Implements ICloneable
        ''' <summary>
        ''' Bar width settings. A short line resets all five fields to zero rather than to style
        ''' defaults.
        ''' </summary>
        Public Version As Integer
        Public [Type] As Integer
        Public Amount As Integer
        Public Amounthold As Integer
        Public PercentEmpty As Double

        Friend Sub ParseFields(ByVal c As String)
            Dim S() As String = {StringTable2.GetText(2624)}
            Dim Delim, i As Integer

            Delim = LineParser.ParseFields(c, ReportSettings.BarWidthDelimiter, S)
            If Delim <= 4 Then
                ' Zero is used for every field here, including PercentEmpty. This differs from
                ' BarType, which falls back to a drawn default.
                Version = 0 : [Type] = 0 : Amount = 0 : Amounthold = 0 : PercentEmpty = 0
                Return
            End If
            i = 0
            i += 1 : Version = ColorConversion.ToDouble2(S(i))
            i += 1 : [Type] = ColorConversion.ToDouble2(S(i))
            i += 1 : Amount = ColorConversion.ToDouble2(S(i))
            i += 1 : Amounthold = ColorConversion.ToDouble2(S(i))
            i += 1 : PercentEmpty = ColorConversion.ToDouble2(S(i))

        End Sub

        ''' <summary>Writes the five fields in the order ParseFields reads them.</summary>
        Friend Function Serialize() As String
            Dim d As String = ReportSettings.BarWidthDelimiter
            Return Version.ToString & d & [Type].ToString & d & Amount.ToString & d & Amounthold.ToString & d & PercentEmpty.ToString
        End Function


        ''' <summary>
        ''' Returns a boxed copy that callers cast back to BarWidthType. Structure fields go through their own
        ''' Clone and arrays are copied, so the copy shares nothing with the original.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As New BarWidthType
            With Copy
                .Version = Version
                .[Type] = [Type]
                .Amount = Amount
                .Amounthold = Amounthold
                .PercentEmpty = PercentEmpty
            End With
            Return Copy
        End Function
    End Structure

    ''' <summary>
    ''' Box-plot layout. The saved settings run from Version to VertHort plus BoxWidth. The fields
    ''' after that are working values that are never saved.
    ''' </summary>
    <Serializable()> _
    Structure BorderBoxPlotType
        Implements ICloneable
        Public Version As Integer
        Public Active As Integer
        Public BoxWidth As Integer
        Public Fence As LineGroupsStructure
        Public FenceAddEnds As LineAddEndsType
        Public FenceColorSource As Integer
        Public BoxFill As FillStructure
        Public BoxFillColorSource As Integer
        Public BoxFillTransparency As Integer
        Public BoxFrame As LineGroupsStructure
        Public BoxFrameAddEnds As LineAddEndsType
        Public BoxFrameColorSource As Integer
        Public GroupType As Integer
        Public MarginBetween As Integer
        Public MarginInside As Integer
        Public MarginOutside As Integer
        Public Median As LineGroupsStructure
        Public MedianAddEnds As LineAddEndsType
        Public MedianColorSource As Integer
        Public MultInnerFence As Double
        Public MultOuterFence As Double
        Public OutSize As Integer
        Public OutSizeSev As Integer
        Public OutTransparency As Integer
        Public OutTransparencySev As Integer
        Public OutColor As Integer
        Public OutColorSev As Integer
        Public PlotFrame As LineGroupsStructure
        Public PlotFrameAddEnds As LineAddEndsType
        Public PlotFill As FillStructure
        Public PlotFillTransparency As Integer
        Public Position As Integer
        Public ShowFence As Integer
        Public ShowBoxFill As Integer
        Public ShowBoxFrame As Integer
        Public ShowMedian As Integer
        Public ShowOutliers As Integer
        Public ShowOutliersSev As Integer
        Public ShowPlotFrame As Integer
        Public ShowPlotFill As Integer
        Public VertHort As Integer

        ''' <summary>
        ''' Serialize does not write these working fields and ParseFields does not read them.
        ''' ApplyDefaults leaves them unchanged. Clone does copy them.
        ''' </summary>
        Public GroupStart, N, NumGroups, NumGroupsActive As Integer
        Public XMin, XMax As Double
        Public Bound1, Bound2 As Integer
        Public WhoOpenedMe As Integer

        Public BottomEdge As Integer
        Public LeftEdge As Integer
        Public RightEdge As Integer
        Public TopEdge As Integer
        Public BoxLeftOrTop As Integer
        Public FrameLeftOrTop As Integer
        Public FrameRightOrBottom As Integer
        Public PercentileType As Integer
        Public FrameWidth As Integer
        Public Space As Integer

        ''' <summary>
        ''' Every saved and working field is copied. The nested line, end and fill settings go
        ''' through their own Clone.
        ''' </summary>
        Friend Function Clone() As Object Implements System.ICloneable.Clone
            Dim C As BorderBoxPlotType
            C.Version = Version
            C.Active = Active
            C.BoxWidth = BoxWidth
            C.Fence = DirectCast(Fence.Clone, LineGroupsStructure)
            C.FenceAddEnds = DirectCast(FenceAddEnds.Clone, LineAddEndsType)
            C.FenceColorSource = FenceColorSource
            C.BoxFill = DirectCast(BoxFill.Clone, FillStructure)
            C.BoxFillColorSource = BoxFillColorSource
            C.BoxFillTransparency = BoxFillTransparency
            C.BoxFrame = DirectCast(BoxFrame.Clone, LineGroupsStructure)
            C.BoxFrameAddEnds = DirectCast(BoxFrameAddEnds.Clone, LineAddEndsType)
            C.BoxFrameColorSource = BoxFrameColorSource
            C.GroupType = GroupType
            C.MarginBetween = MarginBetween
            C.MarginInside = MarginInside
            C.MarginOutside = MarginOutside
            C.Median = DirectCast(Median.Clone, LineGroupsStructure)
            C.MedianAddEnds = DirectCast(MedianAddEnds.Clone, LineAddEndsType)
            C.MedianColorSource = MedianColorSource
            C.MultInnerFence = MultInnerFence
            C.MultOuterFence = MultOuterFence
            C.OutSize = OutSize
            C.OutSizeSev = OutSizeSev
            C.OutTransparency = OutTransparency
            C.OutTransparencySev = OutTransparencySev
            C.OutColor = OutColor
            C.OutColorSev = OutColorSev
            C.PlotFrame = DirectCast(PlotFrame.Clone, LineGroupsStructure)
            C.PlotFrameAddEnds = DirectCast(PlotFrameAddEnds.Clone, LineAddEndsType)
            C.PlotFill = DirectCast(PlotFill.Clone, FillStructure)
            C.PlotFillTransparency = PlotFillTransparency
            C.Position = Position
            C.ShowFence = ShowFence
            C.ShowBoxFill = ShowBoxFill
            C.ShowBoxFrame = ShowBoxFrame
            C.ShowMedian = ShowMedian
            C.ShowOutliers = ShowOutliers
            C.ShowOutliersSev = ShowOutliersSev
            C.ShowPlotFrame = ShowPlotFrame
            C.ShowPlotFill = ShowPlotFill
            C.VertHort = VertHort
            C.GroupStart = GroupStart
            C.N = N
            C.NumGroups = NumGroups
            C.NumGroupsActive = NumGroupsActive
            C.XMin = XMin
            C.XMax = XMax
            C.Bound1 = Bound1
            C.Bound2 = Bound2
            C.WhoOpenedMe = WhoOpenedMe
            C.BottomEdge = BottomEdge
            C.LeftEdge = LeftEdge
            C.RightEdge = RightEdge
            C.TopEdge = TopEdge
            C.BoxLeftOrTop = BoxLeftOrTop
            C.FrameLeftOrTop = FrameLeftOrTop
            C.FrameRightOrBottom = FrameRightOrBottom
            C.PercentileType = PercentileType
            C.FrameWidth = FrameWidth
            C.Space = Space

            Return C
        End Function

        ''' <summary>
        ''' Resets every saved setting for orientation x. The working fields keep their current
        ''' values.
        ''' </summary>
        Friend Sub ApplyDefaults(ByVal x As Integer)
            Dim b, b2 As Integer
            ' b and b2 swap with x. With 0, the fence and plot frame get 1 and the median gets 0.
            ' With 1 it is the reverse. Any other x leaves both at 0.
            Select Case x
                Case 0 : b = 1 : b2 = 0
                Case 1 : b = 0 : b2 = 1
            End Select
            Me.Version = 0
            Me.Position = 1
            Me.Active = 0
            ' The orientation is stored as given, even when x is neither 0 nor 1.
            Me.VertHort = x
            Me.Fence.BasedOn(One, b, 1, Color.Black)
            Me.FenceAddEnds.BasedOn(0)
            Me.BoxFill.BasedOn(Color.LightSalmon)
            Me.FenceColorSource = 1
            Me.BoxFillColorSource = 1
            Me.BoxFrameColorSource = 0
            Me.GroupType = 0
            Me.MedianColorSource = 0
            Me.BoxFillTransparency = 0
            Me.BoxFrame.BasedOn(One, Diagonal, 1, Color.Black)
            Me.BoxFrameAddEnds.BasedOn(0)
            Me.MarginInside = 10
            Me.MarginOutside = 10
            Me.MarginBetween = 10
            Me.MultInnerFence = 1.5
            Me.MultOuterFence = 3
            Me.Median.BasedOn(One, b2, 1, Color.Black)
            Me.MedianAddEnds.BasedOn(0)
            Me.PlotFrame.BasedOn(One, b, 2, Color.Black)
            Me.PlotFrameAddEnds.BasedOn(0)
            Me.PlotFill.BasedOn(Color.White)
            Me.PlotFillTransparency = 0
            Me.ShowFence = 1
            Me.ShowBoxFill = 1
            Me.ShowBoxFrame = 1
            Me.ShowOutliers = 0
            Me.ShowOutliersSev = 0
            Me.ShowPlotFill = 1
            Me.ShowPlotFrame = 1
            Me.ShowMedian = 1
            Me.OutColor = Color.Black.ToArgb
            Me.OutSize = 8
            Me.OutTransparency = 0
            Me.OutColorSev = Color.Black.ToArgb
            Me.OutSizeSev = 8
            Me.OutTransparencySev = 0
            Me.BoxWidth = 18
        End Sub


        ''' <summary>
        ''' Reads the saved settings in the order Serialize writes them. A short line is replaced by
        ''' the x = 1 defaults.
        ''' </summary>
        Friend Sub ParseFields(ByVal c As String)
            Dim s() As String = {StringTable2.GetText(2624)}
            Dim i, delim As Integer

            delim = LineParser.ParseFields(c, ReportSettings.BoxPlotDelimiter, s)
            ' Seventeen or fewer parts counts as an old or empty line. Every saved field is then
            ' reset by ApplyDefaults(1), not only the missing ones.
            If delim <= 17 Then
                ApplyDefaults(1)
                Return
            End If
            i = 0
            ' The read order follows Serialize, not declaration order. For example, MarginBetween
            ' precedes MarginInside, and BoxWidth comes last.
            i += 1 : Version = ColorConversion.ToDouble2(s(i))
            i += 1 : Active = ColorConversion.ToDouble2(s(i))
            i += 1 : Fence.Parse(s(i))
            i += 1 : FenceAddEnds.Deserialize(s(i))
            i += 1 : FenceColorSource = ColorConversion.ToDouble2(s(i))
            i += 1 : BoxFill.Char2Object(s(i))
            i += 1 : BoxFillColorSource = ColorConversion.ToDouble2(s(i))
            i += 1 : BoxFillTransparency = ColorConversion.ToDouble2(s(i))
            i += 1 : BoxFrame.Parse(s(i))
            i += 1 : BoxFrameAddEnds.Deserialize(s(i))
            i += 1 : BoxFrameColorSource = ColorConversion.ToDouble2(s(i))
            i += 1 : GroupType = ColorConversion.ToDouble2(s(i))
            ' CInt rounds halves to the nearest even number, so a stored 2.5 reads back as 2 and
            ' 3.5 as 4.
            i += 1 : MarginBetween = CInt(ColorConversion.ToDouble2(s(i)))
            i += 1 : MarginInside = CInt(ColorConversion.ToDouble2(s(i)))
            i += 1 : MarginOutside = CInt(ColorConversion.ToDouble2(s(i)))
            i += 1 : Median.Parse(s(i))
            i += 1 : MedianAddEnds.Deserialize(s(i))
            i += 1 : MedianColorSource = ColorConversion.ToDouble2(s(i))
            i += 1 : MultInnerFence = ColorConversion.ToDouble2(s(i))
            i += 1 : MultOuterFence = ColorConversion.ToDouble2(s(i))
            i += 1 : OutColor = CInt(ColorConversion.ToDouble2(s(i)))
            i += 1 : OutColorSev = CInt(ColorConversion.ToDouble2(s(i)))
            i += 1 : OutSize = CInt(ColorConversion.ToDouble2(s(i)))
            i += 1 : OutSizeSev = CInt(ColorConversion.ToDouble2(s(i)))
            i += 1 : OutTransparency = CInt(ColorConversion.ToDouble2(s(i)))
            i += 1 : OutTransparencySev = CInt(ColorConversion.ToDouble2(s(i)))
            i += 1 : PlotFrame.Parse(s(i))
            i += 1 : PlotFrameAddEnds.Deserialize(s(i))
            i += 1 : PlotFill.Char2Object(s(i))
            i += 1 : PlotFillTransparency = ColorConversion.ToDouble2(s(i))
            i += 1 : Position = ColorConversion.ToDouble2(s(i))
            i += 1 : ShowFence = ColorConversion.ToDouble2(s(i))
            i += 1 : ShowBoxFill = ColorConversion.ToDouble2(s(i))
            i += 1 : ShowBoxFrame = ColorConversion.ToDouble2(s(i))
            i += 1 : ShowMedian = ColorConversion.ToDouble2(s(i))
            i += 1 : ShowOutliers = ColorConversion.ToDouble2(s(i))
            i += 1 : ShowOutliersSev = ColorConversion.ToDouble2(s(i))
            i += 1 : ShowPlotFrame = ColorConversion.ToDouble2(s(i))
            i += 1 : ShowPlotFill = ColorConversion.ToDouble2(s(i))
            i += 1 : VertHort = ColorConversion.ToDouble2(s(i))
            i += 1 : BoxWidth = ColorConversion.ToDouble2(s(i))
        End Sub

        ''' <summary>
        ''' This field order must stay in step with ParseFields. New fields belong after BoxWidth so
        ''' that older lines still parse.
        ''' </summary>
        Friend Function Serialize() As String
            Dim delim As String = ReportSettings.BoxPlotDelimiter
            Dim s As String = Version.ToString

            s &= delim & Active.ToString
            s &= delim & Fence.Serialize
            s &= delim & FenceAddEnds.Object2Char
            s &= delim & FenceColorSource.ToString
            s &= delim & BoxFill.Serialize
            s &= delim & BoxFillColorSource.ToString
            s &= delim & BoxFillTransparency.ToString
            s &= delim & BoxFrame.Serialize
            s &= delim & BoxFrameAddEnds.Object2Char
            s &= delim & BoxFrameColorSource.ToString
            s &= delim & GroupType.ToString
            s &= delim & MarginBetween.ToString
            s &= delim & MarginInside.ToString
            s &= delim & MarginOutside.ToString
            s &= delim & Median.Serialize
            s &= delim & MedianAddEnds.Object2Char
            s &= delim & MedianColorSource.ToString
            s &= delim & MultInnerFence.ToString
            s &= delim & MultOuterFence.ToString
            s &= delim & OutColor.ToString
            s &= delim & OutColorSev.ToString
            s &= delim & OutSize.ToString
            s &= delim & OutSizeSev.ToString
            s &= delim & OutTransparency.ToString
            s &= delim & OutTransparencySev.ToString
            s &= delim & PlotFrame.Serialize
            s &= delim & PlotFrameAddEnds.Object2Char
            s &= delim & PlotFill.Serialize
            s &= delim & PlotFillTransparency.ToString
            s &= delim & Position.ToString
            s &= delim & ShowFence.ToString
            s &= delim & ShowBoxFill.ToString
            s &= delim & ShowBoxFrame.ToString
            s &= delim & ShowMedian.ToString
            s &= delim & ShowOutliers.ToString
            s &= delim & ShowOutliersSev.ToString
            s &= delim & ShowPlotFrame.ToString
            s &= delim & ShowPlotFill.ToString
            s &= delim & VertHort.ToString
            ' BoxWidth is written last, after VertHort, which breaks the declaration order.
            ' ParseFields reads it last as well.
            s &= delim & BoxWidth.ToString
            Return s
        End Function

    End Structure

    <Serializable()> _
    Partial Structure BorderDTraceType
        Implements ICloneable
        ''' <summary>
        ''' Density-trace layout settings. N, NumGroups, the bounds, the ranges and the edges are
        ''' kept alongside the style fields.
        ''' </summary>
        Public Version As Integer
        Public Active As Integer
        Public DTFrame As LineGroupsStructure
        Public DTFrameAddEnds As LineAddEndsType
        Public DTFill As FillStructure
        Public DTFillTransparency As Integer
        Public DTraceType As Integer
        Public Faces As Integer
        Public FillColorSource As Integer
        Public LeftOrTop As Integer
        Public LineColorSource As Integer
        Public MarginInside As Integer
        Public MarginOutside As Integer
        Public NumCalcs As Integer
        Public PcntData As Integer
        Public PlotFrame As LineGroupsStructure
        Public PlotFrameAddEnds As LineAddEndsType
        Public PlotFill As FillStructure
        Public PlotFillTransparency As Integer
        Public PolygonFillType As Integer
        Public Position As Integer
        Public ShowFrameBaseOnly As Integer
        Public ShowDTFrame As Integer
        Public ShowDTFill As Integer
        Public ShowPlotFrame As Integer
        Public ShowPlotFill As Integer
        Public VertHort As Integer
        Public Width As Integer

        Public N As Integer
        Public NumGroups As Integer
        Public Bound1, Bound2 As Integer
        Public XMin, XMax As Double
        Public MaxCount As Integer
        Public MaxCountX As Double

        Public BottomEdge As Integer
        Public LeftEdge As Integer
        Public RightEdge As Integer
        Public TopEdge As Integer

    End Structure


End Module
End Namespace
