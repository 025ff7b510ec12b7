' Converts rose plot settings to and from one string of fields joined by
' ReportSettings.sFieldDelimit, and copies rose plot input records. ToDelimitedString writes
' scalars with ToString and nested parts through their own serializers. LoadFromString reads the
' same fields back in the same order, so a field added, moved or dropped in one method must change
' identically in the other. NumLines and NumOrder are written before the runs they size, which
' lets the reader allocate Line and Order before reaching them. RosePlotInType.Clone gets its
' parameter block and each data array element through their own Clone methods.
Namespace Charting
Partial Module ChartStructures

#Region "PLOT PARAMETER TYPING"

Partial Public Structure RosePlotType
        Implements ICloneable

        ''' <summary>
        ''' Rebuilds the structure from a string made by ToDelimitedString, taking each field
        ''' strictly in sequence by advancing i, so a value's meaning depends only on its position.
        ''' A full string holds 83 fixed fields, plus NumLines line fields, plus NumOrder + 1 order
        ''' entries. For example, NumLines = 2 and NumOrder = 3 gives 83 + 2 + 4 = 89 fields.
        ''' </summary>
        Friend Sub LoadFromString(ByVal s As String)

            Dim pList() As String
            Dim N As Integer

            ' pList starts with one seeded slot, then ParseFields receives it and returns the
            ' field count N, which alone decides between defaults and a full read.
            ReDim pList(0)
            pList(0) = StringTable2.GetText(2624)
            N = LineParser.ParseFields(s, ReportSettings.sFieldDelimit, pList)


            ' A string of 10 or fewer fields gets defaults from Initialize. Eleven or more takes
            ' the full read, with no further check of length.
            If N <= 10 Then

                Initialize()

            Else

                Dim i As Integer = 0


                ' Nested parts are reset before being overwritten, so nothing from an earlier load
                ' survives. GridLine1 and GridLine2 become two-element arrays, which matches the
                ' four grid line fields read below.
                ChartHelpers.InitializeAxes(3, Axis)
                ReDim GridLine1(1)
                ReDim GridLine2(1)

                Legend.Initialize()
                Labs.init()
                PlotData.Initialize()
                Meta.Initialize()

                ' i starts at 0 and is incremented before every read, so Version comes from
                ' pList(1) and pList(0) is never read here.
                i += 1
                Version = CInt(ColorConversion.ToDouble2(pList(i)))
                i += 1
                NumItems = CInt(ColorConversion.ToDouble2(pList(i)))
                i += 1
                NumLines = CInt(ColorConversion.ToDouble2(pList(i)))
                i += 1
                NumOrder = CInt(ColorConversion.ToDouble2(pList(i)))
                i += 1
                NumSyms = CInt(ColorConversion.ToDouble2(pList(i)))
                i += 1
                NumSymRefs = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                ' Axes are stored in the order 2, 3, 0, 1, mirroring ToDelimitedString. Reading
                ' them as 0 to 3 would give each axis another axis's settings.
                Axis(2).ParseFromString(pList(i))

                i += 1
                Axis(3).ParseFromString(pList(i))

                i += 1
                Axis(0).ParseFromString(pList(i))

                i += 1
                Axis(1).ParseFromString(pList(i))

                ' Line gets NumLines + 1 slots, but only slots 1 through NumLines are filled, so
                ' Line(0) keeps its default. With NumLines = 0, no line fields are consumed and
                ' the next field read is the first grid line.
                ReDim Line(NumLines)

                For j As Integer = 1 To NumLines

                    i += 1
                    Line(j).ParseFromString(pList(i))

                Next


                i += 1
                ' Every field from here on sits at an offset that depends on NumLines, so a wrong
                ' count shifts all later fields.
                GridLine1(0).Parse(pList(i))

                i += 1
                GridLine1(1).Parse(pList(i))

                i += 1
                GridLine2(0).Parse(pList(i))

                i += 1
                GridLine2(1).Parse(pList(i))

                i += 1
                Labs.ParseFourTitles(pList(i))

                i += 1
                ' This Initialize overload takes the legend's stored field, unlike the
                ' parameterless reset above.
                Legend.Initialize(3, pList(i), 17)

                i += 1
                Meta.Parse(pList(i))

                ' Order runs from 0 to NumOrder inclusive, so NumOrder = 3 consumes four fields.
                ReDim Order(NumOrder)

                For j As Integer = 0 To NumOrder
                    i += 1
                    Order(j) = CInt(ColorConversion.ToDouble2(pList(i)))
                Next

                i += 1
                PlotData.ParseText(pList(i))

                i += 1
                Symbols.Deserialize(pList(i))

                i += 1
                ExtraSymbols.Deserialize(pList(i))

                i += 1
                ' Xfactor and Yfactor are assigned without the CInt rounding used for the integer
                ' fields.
                Xfactor = ColorConversion.ToDouble2(pList(i))

                i += 1
                Yfactor = ColorConversion.ToDouble2(pList(i))

                i += 1
                DataLimits.Parse(pList(i))

                i += 1
                DataType = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                MagnitudeType = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                Direction = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                ReferenceAngle = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                InteriorObjects = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                InteriorObjectsRadius = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                InteriorObjectsBins = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                InteriorObjectsMax = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                ShowInteriorObjectsFills = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                InteriorObjectsFills.ParseText(pList(i))

                i += 1
                ShowInteriorObjectsBorders = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                InteriorObjectsBorders.Parse(pList(i))

                i += 1
                RawDataBins = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                RawDataRadius = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                RawDataWidth = CInt(ColorConversion.ToDouble2(pList(i)))


                i += 1
                ' The mean symbol, reference circle and mean line groups each start with their
                ' Show flag, read as an integer. The group's format settings and radius follow the
                ' flag.
                ShowMeanSymbols = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                MeanSymbols.Deserialize(pList(i))

                i += 1
                MeanSymbolRadius = CInt(ColorConversion.ToDouble2(pList(i)))


                i += 1
                ShowReferenceCircle = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                ReferenceCircle.Parse(pList(i))

                i += 1
                ReferenceCircleAddEnds.Deserialize(pList(i))

                i += 1
                ReferenceCircleRadius = CInt(ColorConversion.ToDouble2(pList(i)))


                i += 1
                ShowMeanLines = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                MeanLines.Parse(pList(i))

                i += 1
                MeanLineRadius = CInt(ColorConversion.ToDouble2(pList(i)))


                i += 1
                GroupDisplay = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                RosePetalWidth = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                HistogramBasePercent = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                NumMagnitudeCircles = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                NumRadialAxes = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                MagnitudeCircles.Parse(pList(i))

                i += 1
                MagnitudeCirclesAddEnds.Deserialize(pList(i))

                i += 1
                MagnitudeLine.Parse(pList(i))

                i += 1
                MagnitudeLineAddEnds.Deserialize(pList(i))

                i += 1
                RadialAxesLine.Parse(pList(i))

                i += 1
                RadialAxesLineAddEnds.Deserialize(pList(i))

                i += 1
                ' The alternate bin fills are read with assignFromInputString but written with
                ' Serialize. Despite the different names, the two must stay inverses of each
                ' other.
                AlternateBinFill1.assignFromInputString(pList(i))

                i += 1
                AlternateBinFill2.assignFromInputString(pList(i))

                i += 1
                MagnitudeLabelFont.Deserialize(pList(i))

                i += 1
                ' These four Show flags come after all the magnitude and radial formats rather
                ' than beside them, unlike the groups above.
                ShowMagnitudeCircles = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                ShowMagnitudeLabels = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                ShowMagnitudeLine = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                ShowAlternateBinFill = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                MagnitudeLabelAngle = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                MagnitudeLabelFormat.Deserialize(pList(i))

                i += 1
                MagnitudeLabelShiftHorizontal = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                MagnitudeLabelShiftVertical = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                ReferenceCircleNumMajorTicks = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                ReferenceCircleNumMinorTicks = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                ReferenceCircleLabelFormat.Deserialize(pList(i))

                i += 1
                ReferenceCircleLabelRadiusAdd = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                ShowReferenceCircleLabels = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                ShowReferenceCircleMajorTickmarks = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                ShowReferenceCircleMinorTickmarks = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                ReferenceCircleLabelFont.Deserialize(pList(i))

                i += 1
                ' Tickmark formats use the ParseTickmark and SerializeTickmark pair rather than
                ' Parse and Serialize.
                ReferenceCircleMajorTickmarkFormat.ParseTickmark(pList(i))

                i += 1
                ReferenceCircleMinorTickmarkFormat.ParseTickmark(pList(i))

                i += 1
                LegendSymbolColorFrom = CInt(ColorConversion.ToDouble2(pList(i)))

                i += 1
                ' BinOffset and BinOffsetData go through CSng instead of CInt, so a fractional
                ' offset such as 0.5 is kept rather than rounded.
                BinOffset = CSng(ColorConversion.ToDouble2(pList(i)))

                i += 1
                BinOffsetData = CSng(ColorConversion.ToDouble2(pList(i)))

            End If

        End Sub

        ''' <summary>
        ''' Builds the string that LoadFromString reads. Version comes first with no leading
        ''' delimiter, and every later field is prefixed by one, so a result with k fields holds k -
        ''' 1 delimiters.
        ''' </summary>
        Friend Function ToDelimitedString() As String

            Dim s As String
            Dim j As Integer

            s = ReportSettings.sFieldDelimit
            ToDelimitedString = Version.ToString

            ToDelimitedString &= s & NumItems.ToString

            ToDelimitedString &= s & NumLines.ToString

            ToDelimitedString &= s & NumOrder.ToString

            ToDelimitedString &= s & NumSyms.ToString

            ToDelimitedString &= s & NumSymRefs.ToString

            ' Uses the same 2, 3, 0, 1 axis order as LoadFromString.
            ToDelimitedString &= s & Axis(2).Serialize

            ToDelimitedString &= s & Axis(3).Serialize

            ToDelimitedString &= s & Axis(0).Serialize

            ToDelimitedString &= s & Axis(1).Serialize

            For j = 1 To NumLines
                ToDelimitedString &= s & Line(j).assignOutputString

            Next

            ToDelimitedString &= s & GridLine1(0).assignOutputString

            ToDelimitedString &= s & GridLine1(1).assignOutputString

            ToDelimitedString &= s & GridLine2(0).assignOutputString

            ToDelimitedString &= s & GridLine2(1).assignOutputString

            ToDelimitedString &= s & Labs.Serialize

            ToDelimitedString &= s & Legend.assignOutputString

            ToDelimitedString &= s & Meta.Serialize

            ' Writes NumOrder + 1 entries, Order(0) through Order(NumOrder), which is the count
            ' the reader consumes after Meta.
            For j = 0 To NumOrder
                ToDelimitedString &= s & Order(j).ToString

            Next

            ToDelimitedString &= s & PlotData.Serialize

            ToDelimitedString &= s & Symbols.Serialize

            ToDelimitedString &= s & ExtraSymbols.Serialize

            ToDelimitedString &= s & Xfactor.ToString

            ToDelimitedString &= s & Yfactor.ToString

            ToDelimitedString &= s & DataLimits.Serialize

            ToDelimitedString &= s & DataType.ToString

            ToDelimitedString &= s & MagnitudeType.ToString

            ToDelimitedString &= s & Direction.ToString

            ToDelimitedString &= s & ReferenceAngle.ToString

            ToDelimitedString &= s & InteriorObjects.ToString

            ToDelimitedString &= s & InteriorObjectsRadius.ToString

            ToDelimitedString &= s & InteriorObjectsBins.ToString

            ToDelimitedString &= s & InteriorObjectsMax.ToString

            ToDelimitedString &= s & ShowInteriorObjectsFills.ToString

            ToDelimitedString &= s & InteriorObjectsFills.Serialize

            ToDelimitedString &= s & ShowInteriorObjectsBorders.ToString

            ToDelimitedString &= s & InteriorObjectsBorders.Serialize

            ToDelimitedString &= s & RawDataBins.ToString

            ToDelimitedString &= s & RawDataRadius.ToString

            ToDelimitedString &= s & RawDataWidth.ToString

            ToDelimitedString &= s & ShowMeanSymbols.ToString

            ToDelimitedString &= s & MeanSymbols.Serialize

            ToDelimitedString &= s & MeanSymbolRadius.ToString

            ToDelimitedString &= s & ShowReferenceCircle.ToString

            ToDelimitedString &= s & ReferenceCircle.Serialize

            ToDelimitedString &= s & ReferenceCircleAddEnds.assignOutputString

            ToDelimitedString &= s & ReferenceCircleRadius.ToString

            ToDelimitedString &= s & ShowMeanLines.ToString

            ToDelimitedString &= s & MeanLines.Serialize

            ToDelimitedString &= s & MeanLineRadius.ToString

            ToDelimitedString &= s & GroupDisplay.ToString

            ToDelimitedString &= s & RosePetalWidth.ToString

            ToDelimitedString &= s & HistogramBasePercent.ToString

            ToDelimitedString &= s & NumMagnitudeCircles.ToString

            ToDelimitedString &= s & NumRadialAxes.ToString

            ToDelimitedString &= s & MagnitudeCircles.Serialize

            ToDelimitedString &= s & MagnitudeCirclesAddEnds.assignOutputString

            ToDelimitedString &= s & MagnitudeLine.Serialize

            ToDelimitedString &= s & MagnitudeLineAddEnds.assignOutputString

            ToDelimitedString &= s & RadialAxesLine.Serialize

            ToDelimitedString &= s & RadialAxesLineAddEnds.assignOutputString

            ToDelimitedString &= s & AlternateBinFill1.Serialize

            ToDelimitedString &= s & AlternateBinFill2.Serialize

            ToDelimitedString &= s & MagnitudeLabelFont.Serialize

            ToDelimitedString &= s & ShowMagnitudeCircles.ToString

            ToDelimitedString &= s & ShowMagnitudeLabels.ToString

            ToDelimitedString &= s & ShowMagnitudeLine.ToString

            ToDelimitedString &= s & ShowAlternateBinFill.ToString

            ToDelimitedString &= s & MagnitudeLabelAngle.ToString

            ToDelimitedString &= s & MagnitudeLabelFormat.Serialize

            ToDelimitedString &= s & MagnitudeLabelShiftHorizontal.ToString

            ToDelimitedString &= s & MagnitudeLabelShiftVertical.ToString

            ToDelimitedString &= s & ReferenceCircleNumMajorTicks.ToString

            ToDelimitedString &= s & ReferenceCircleNumMinorTicks.ToString

            ToDelimitedString &= s & ReferenceCircleLabelFormat.Serialize

            ToDelimitedString &= s & ReferenceCircleLabelRadiusAdd.ToString

            ToDelimitedString &= s & ShowReferenceCircleLabels.ToString

            ToDelimitedString &= s & ShowReferenceCircleMajorTickmarks.ToString

            ToDelimitedString &= s & ShowReferenceCircleMinorTickmarks.ToString

            ToDelimitedString &= s & ReferenceCircleLabelFont.Serialize

            ToDelimitedString &= s & ReferenceCircleMajorTickmarkFormat.SerializeTickmark

            ToDelimitedString &= s & ReferenceCircleMinorTickmarkFormat.SerializeTickmark

            ToDelimitedString &= s & LegendSymbolColorFrom.ToString

            ' These are the last two fields, so anything appended after them must also be read
            ' after BinOffsetData in LoadFromString.
            ToDelimitedString &= s & BinOffset.ToString

            ToDelimitedString &= s & BinOffsetData.ToString

        End Function

    End Structure

    ''' <summary>
    ''' Holds the input side of a rose plot: a version number, an input string, an input parameter
    ''' block and an array of plot data arrays.
    ''' </summary>
    <Serializable()> _
    Public Structure RosePlotInType
        Implements System.ICloneable

        Public Version As Integer
        Public InString As String
        Public InputParams As SpInParmsType
        Public XYData() As PlotArrayType

        ''' <summary>
        ''' Returns a boxed copy that gets a new XYData array, so replacing an element in the copy
        ''' leaves this instance's array unchanged. Version and InString are assigned directly.
        ''' Because String is immutable, sharing the reference needs no duplication.
        ''' </summary>
        Friend Function Clone() As Object Implements System.ICloneable.Clone

            Dim d As RosePlotInType

            d.Version = Version
            d.InString = InString
            d.InputParams = CType(InputParams.Clone(), SpInParmsType)

            ' When XYData is Nothing, the copy's XYData also stays Nothing, because a freshly
            ' declared structure starts with its array field unset.
            If XYData IsNot Nothing Then
                Dim e As Integer = XYData.GetUpperBound(0)
                ' For an empty source array the upper bound is -1, so ReDim creates an empty array
                ' and the loop body never runs.
                ReDim d.XYData(e)
                For g As Integer = 0 To e
                    d.XYData(g) = CType(XYData(g).Clone(), PlotArrayType)
                Next
            End If

            Return d

        End Function

    End Structure

    <Serializable()> _
    Partial Public Structure ScatterPlotType
        Implements System.ICloneable

        '   General Information

    End Structure

#End Region

End Module
End Namespace
