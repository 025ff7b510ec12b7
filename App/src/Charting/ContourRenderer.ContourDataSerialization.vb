' Converts contour plot settings and data-limit records to and from delimiter-separated strings,
' and makes copies of limit records and contour line lists. Each LoadFromString splits its input
' with LineParser.ParseFields, then walks the resulting array with a pointer in exactly the field
' order that the matching SerializeToString writes, so the two methods of each structure must be
' changed together. When too few fields come back, the plot settings are reset to fixed defaults
' and the limits call SetDefaults instead. The plot settings and the limits use separate
' delimiters from ReportSettings.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Module ContourRenderer

   Partial Structure ContourPlotDataType

        '*******************************************************************
        Friend Sub LoadFromString(ByVal pData As String)

            Dim Params() As String
            Dim iPtr As Integer
            Dim Temp As Integer
         
            ' Params is seeded with one element before parsing; ParseFields receives the array by
            ' position and its return value is treated as the field count.
            ReDim Params(0)
            Params(0) = StringTable2.GetText(2624)
            Temp = LineParser.ParseFields(pData, ReportSettings.PlotDataDelimiter, Params)

            ' Ten or fewer fields are treated as an empty or unusable record, so every member is
            ' reset rather than partly read. A full record has 37 fixed fields plus one per group
            ' variable.
            If (Temp <= 10) Then

                ' Defaults give 12-unit margins on all four sides, a 500 by 500 data area, N of
                ' 100, background and interior fills shown, and no frame.
                Version = 0
                Margin(2) = 12
                Margin(3) = 12
                Margin(0) = 12
                Margin(1) = 12
                DataWidth = 500
                DataHeight = 500
                Orientation = 0
                N = 100
                BackgroundFill.Parse(StringTable2.GetText(50052))
                BackgroundFill.Parse(StringTable2.GetText(50052))
                BackgroundTransparency = 0
                InteriorTransparency = 0
                ShowBackgroundFill = 1
                ShowBackgroundFrame = 0
                ShowInteriorFill = 1
                BackgroundFrame.Parse(StringTable2.GetText(50052))
                InteriorFill.Parse(StringTable2.GetText(50052))
                ' Zero ranges and zero slice counts leave the axes with no limits set.
                XMin = 0
                XMax = 0
                XSlices = 0
                YMin = 0
                YMax = 0
                YSlices = 0
                ZMin = 0
                ZMax = 0
                ZSlices = 0
                ZSliceType = ZSliceKind.ExactValues
                XAxisSet = 0
                YAxisSet = 0
                ZAxisSet = 0
                iGridLine1(1) = 0
                iGridLine2(1) = 0
                iGridLine1(0) = 0
                iGridLine2(0) = 0
                NumGroups = 0
                NumGroupVars = 0
                MaxGroupVars = 0

                ' With NumGroupVars at 0, GroupVars ends up as a single element at index 0 holding
                ' 0, matching what the loaded branch allocates for zero group variables.
                ReDim GroupVars(NumGroupVars)
                Dim iGroupVar As Integer
                For iGroupVar = 0 To NumGroupVars
                    GroupVars(iGroupVar) = 0
                Next iGroupVar

            Else

                Dim iGroupVar As Integer

                ' iPtr is advanced before each read, so the first value read is Params(1), which
                ' holds Version, the first field SerializeToString writes.
                iPtr = 0

                iPtr = iPtr + 1
                Version = CInt(ColorConversion.ToDouble2(Params(iPtr)))

                iPtr = iPtr + 1
                ' Margins are stored in the order 2, 3, 0, 1, and SerializeToString writes them in
                ' that same order, so the indices must not be reordered on one side only.
                Margin(2) = CInt(ColorConversion.ToDouble2(Params(iPtr)))
                iPtr = iPtr + 1
                Margin(3) = CInt(ColorConversion.ToDouble2(Params(iPtr)))
                iPtr = iPtr + 1
                Margin(0) = CInt(ColorConversion.ToDouble2(Params(iPtr)))
                iPtr = iPtr + 1
                Margin(1) = CInt(ColorConversion.ToDouble2(Params(iPtr)))

                iPtr = iPtr + 1
                ' Height is read before width here, and SerializeToString also writes height
                ' first.
                DataHeight = CInt(ColorConversion.ToDouble2(Params(iPtr)))
                iPtr = iPtr + 1
                DataWidth = CInt(ColorConversion.ToDouble2(Params(iPtr)))

                iPtr = iPtr + 1
                Orientation = CInt(ColorConversion.ToDouble2(Params(iPtr)))
                iPtr = iPtr + 1
                N = CInt(ColorConversion.ToDouble2(Params(iPtr)))

                iPtr = iPtr + 1
                ' The show flags are stored as integers, with the defaults above using 1 for shown
                ' and 0 for hidden.
                ShowBackgroundFill = CInt(ColorConversion.ToDouble2(Params(iPtr)))
                iPtr = iPtr + 1
                ShowBackgroundFrame = CInt(ColorConversion.ToDouble2(Params(iPtr)))
                iPtr = iPtr + 1
                ShowInteriorFill = CInt(ColorConversion.ToDouble2(Params(iPtr)))
                iPtr = iPtr + 1
                ' Frame and fills are single fields, each holding the fill's own serialized text,
                ' which Parse interprets.
                BackgroundFrame.Parse(Params(iPtr))
                iPtr = iPtr + 1
                BackgroundFill.Parse(Params(iPtr))
                iPtr = iPtr + 1
                BackgroundTransparency = CInt(ColorConversion.ToDouble2(Params(iPtr)))
                iPtr = iPtr + 1
                InteriorTransparency = CInt(ColorConversion.ToDouble2(Params(iPtr)))

                iPtr = iPtr + 1
                InteriorFill.Parse(Params(iPtr))

                iPtr = iPtr + 1
                ' Range limits are kept as Double, while slice counts go through CInt, which
                ' rounds to the nearest integer (for example, 4.5 becomes 4 and 5.5 becomes 6).
                XMin = ColorConversion.ToDouble2(Params(iPtr))
                iPtr = iPtr + 1
                XMax = ColorConversion.ToDouble2(Params(iPtr))
                iPtr = iPtr + 1
                XSlices = CInt(ColorConversion.ToDouble2(Params(iPtr)))
                iPtr = iPtr + 1
                YMin = ColorConversion.ToDouble2(Params(iPtr))
                iPtr = iPtr + 1
                YMax = ColorConversion.ToDouble2(Params(iPtr))
                iPtr = iPtr + 1
                YSlices = CInt(ColorConversion.ToDouble2(Params(iPtr)))

                iPtr = iPtr + 1
                ZMin = ColorConversion.ToDouble2(Params(iPtr))
                iPtr = iPtr + 1
                ZMax = ColorConversion.ToDouble2(Params(iPtr))
                iPtr = iPtr + 1
                ZSlices = CInt(ColorConversion.ToDouble2(Params(iPtr)))
                iPtr = iPtr + 1
                ' The slice kind is written as its integer value by SerializeToString and is cast
                ' back to ZSliceKind here.
                ZSliceType = CType(CInt(ColorConversion.ToDouble2(Params(iPtr))), ZSliceKind)

                iPtr = iPtr + 1
                XAxisSet = CInt(ColorConversion.ToDouble2(Params(iPtr)))
                iPtr = iPtr + 1
                YAxisSet = CInt(ColorConversion.ToDouble2(Params(iPtr)))
                iPtr = iPtr + 1
                ZAxisSet = CInt(ColorConversion.ToDouble2(Params(iPtr)))

                iPtr = iPtr + 1
                ' Grid line values for index 1 come before those for index 0, mirroring the
                ' serializer.
                iGridLine1(1) = ColorConversion.ToDouble2(Params(iPtr))
                iPtr = iPtr + 1
                iGridLine2(1) = ColorConversion.ToDouble2(Params(iPtr))
                iPtr = iPtr + 1
                iGridLine1(0) = ColorConversion.ToDouble2(Params(iPtr))
                iPtr = iPtr + 1
                iGridLine2(0) = ColorConversion.ToDouble2(Params(iPtr))

                iPtr = iPtr + 1
                ' NumGroupVars must be read before the variable-length tail, because it decides
                ' how many more fields follow.
                NumGroups = CInt(ColorConversion.ToDouble2(Params(iPtr)))
                iPtr = iPtr + 1
                NumGroupVars = CInt(ColorConversion.ToDouble2(Params(iPtr)))
                iPtr = iPtr + 1
                MaxGroupVars = CInt(ColorConversion.ToDouble2(Params(iPtr)))

                ' The array is sized 0 to NumGroupVars, but only indices 1 and up hold stored
                ' values; index 0 keeps its default 0.
                ReDim GroupVars(NumGroupVars)

                ' For example, NumGroupVars of 3 reads Params(38) through Params(40) into
                ' GroupVars(1) through GroupVars(3).
                For iGroupVar = 1 To NumGroupVars

                    iPtr = iPtr + 1
                    GroupVars(iGroupVar) = CInt(ColorConversion.ToDouble2(Params(iPtr)))

                Next iGroupVar

            End If

        End Sub


        '*******************************************************************
        'Parameters are returned in this order.
        '*******************************************************************
        Friend Function SerializeToString() As String

            Dim iGroupVar As Integer

            Dim Delim As String
            ' Must be the same delimiter that LoadFromString passes to ParseFields, or the record
            ' will not split back into the same fields.
            Delim = ReportSettings.PlotDataDelimiter

            Dim Params As String

            ' Version is written first with no leading delimiter; every later field is preceded by
            ' Delim.
            Params = Version.ToString()

            Params = Params & Delim & Margin(2).ToString()
            Params = Params & Delim & Margin(3).ToString()
            Params = Params & Delim & Margin(0).ToString()
            Params = Params & Delim & Margin(1).ToString()

            Params = Params & Delim & DataHeight.ToString()
            Params = Params & Delim & DataWidth.ToString()

            Params = Params & Delim & Orientation.ToString()
            Params = Params & Delim & N.ToString()

            Params = Params & Delim & ShowBackgroundFill.ToString()
            Params = Params & Delim & ShowBackgroundFrame.ToString()
            Params = Params & Delim & ShowInteriorFill.ToString()
            ' The frame and fill serializers produce nested text, so it must not contain Delim or
            ' the field count will shift on reload.
            Params = Params & Delim & BackgroundFrame.Serialize()
            Params = Params & Delim & BackgroundFill.Serialize()
            Params = Params & Delim & BackgroundTransparency.ToString()
            Params = Params & Delim & InteriorTransparency.ToString()

            Params = Params & Delim & InteriorFill.Serialize()

            Params = Params & Delim & XMin.ToString()
            Params = Params & Delim & XMax.ToString()
            Params = Params & Delim & XSlices.ToString()
            Params = Params & Delim & YMin.ToString()
            Params = Params & Delim & YMax.ToString()
            Params = Params & Delim & YSlices.ToString()

            Params = Params & Delim & ZMin.ToString()
            Params = Params & Delim & ZMax.ToString()
            Params = Params & Delim & ZSlices.ToString()
            Params = Params & Delim & CInt(ZSliceType).ToString()

            Params = Params & Delim & XAxisSet.ToString()
            Params = Params & Delim & YAxisSet.ToString()
            Params = Params & Delim & ZAxisSet.ToString()

            Params = Params & Delim & iGridLine1(1).ToString()
            Params = Params & Delim & iGridLine2(1).ToString()
            Params = Params & Delim & iGridLine1(0).ToString()
            Params = Params & Delim & iGridLine2(0).ToString()

            Params = Params & Delim & NumGroups.ToString()
            Params = Params & Delim & NumGroupVars.ToString()
            Params = Params & Delim & MaxGroupVars.ToString()

            ' Index 0 of GroupVars is skipped, so the written tail has exactly NumGroupVars
            ' entries. When NumGroupVars is 0, the record ends after MaxGroupVars.
            For iGroupVar = 1 To NumGroupVars
                Params = Params & Delim & GroupVars(iGroupVar).ToString()
            Next iGroupVar

            ' The result is a single string holding 37 plus NumGroupVars fields.
            SerializeToString = Params

        End Function

    End Structure

    <Serializable()> _
    Partial Structure ContourDataLimitsType

        Implements ICloneable

        ''' <summary>
        ''' The field declaration order differs from the stored order; the stored order is fixed by
        ''' LoadFromString and SerializeToString.
        ''' </summary>
        Public Version As Integer
        Public NumPoints As Integer
        Public ZMin As Double
        Public ZMax As Double
        Public YMin As Double
        Public YMax As Double
        Public XMin As Double
        Public XMax As Double
        ''' <summary>
        ''' The IntsOnly members are stored as integer flags, one per axis.
        ''' </summary>
        Public ZIntsOnly As Integer
        Public YIntsOnly As Integer
        Public XIntsOnly As Integer

        Friend Sub LoadFromString(ByVal pData As String)

            Dim Params() As String
            Dim iPtr As Integer
            Dim Temp As Integer

            ReDim Params(0)
            Params(0) = StringTable2.GetText(2624)
            ' The limits record uses its own delimiter from ReportSettings, which differs from the
            ' plot settings record's.
            Temp = LineParser.ParseFields(pData, ReportSettings.DataLimitsDelimiter, Params)

            ' A full limits record has 11 fields; 8 or fewer are treated as absent and the
            ' defaults are applied.
            If (Temp <= 8) Then

                SetDefaults()

            Else

                iPtr = 0 'location pointer used between calls

                iPtr = iPtr + 1 'parameter position in calling list
                ' As in the plot settings parser, reading starts at Params(1) because the pointer
                ' is advanced first.
                Version = CInt(ColorConversion.ToDouble2(Params(iPtr)))

                iPtr = iPtr + 1 'parameter position in calling list
                NumPoints = CInt(ColorConversion.ToDouble2(Params(iPtr)))

                ' Each axis is stored as minimum, maximum, then IntsOnly flag, in the order X, Y,
                ' Z.
                iPtr = iPtr + 1 'parameter position in calling list
                XMin = ColorConversion.ToDouble2(Params(iPtr))
                iPtr = iPtr + 1 'parameter position in calling list
                XMax = ColorConversion.ToDouble2(Params(iPtr))
                iPtr = iPtr + 1 'parameter position in calling list
                XIntsOnly = CInt(ColorConversion.ToDouble2(Params(iPtr)))

                iPtr = iPtr + 1 'parameter position in calling list
                YMin = ColorConversion.ToDouble2(Params(iPtr))
                iPtr = iPtr + 1 'parameter position in calling list
                YMax = ColorConversion.ToDouble2(Params(iPtr))
                iPtr = iPtr + 1 'parameter position in calling list
                YIntsOnly = CInt(ColorConversion.ToDouble2(Params(iPtr)))

                iPtr = iPtr + 1 'parameter position in calling list
                ZMin = ColorConversion.ToDouble2(Params(iPtr))
                iPtr = iPtr + 1 'parameter position in calling list
                ZMax = ColorConversion.ToDouble2(Params(iPtr))
                iPtr = iPtr + 1 'parameter position in calling list
                ZIntsOnly = CInt(ColorConversion.ToDouble2(Params(iPtr)))


            End If

        End Sub

   
        Friend Function SerializeToString() As String

            Dim Delim As String
            Delim = ReportSettings.DataLimitsDelimiter

            Dim Params As String

            ' Fields are written as Version, NumPoints, then the min, max and IntsOnly values for
            ' X, Y and Z, which is the order LoadFromString reads them.
            Params = Version.ToString()
            Params = Params & Delim & NumPoints.ToString()
            Params = Params & Delim & XMin.ToString()
            Params = Params & Delim & XMax.ToString()
            Params = Params & Delim & XIntsOnly.ToString()
            Params = Params & Delim & YMin.ToString()
            Params = Params & Delim & YMax.ToString()
            Params = Params & Delim & YIntsOnly.ToString()
            Params = Params & Delim & ZMin.ToString()
            Params = Params & Delim & ZMax.ToString()
            Params = Params & Delim & ZIntsOnly.ToString()

            SerializeToString = Params

        End Function


        ''' <summary>
        ''' Returns a boxed copy that callers cast back to ContourDataLimitsType. Structure fields go through their own
        ''' Clone and arrays are copied, so the copy shares nothing with the original.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            ' Every member is a value type, so assigning each one is enough for an independent
            ' copy.
            Dim Copy As New ContourDataLimitsType
            With Copy
                .Version = Version
                .NumPoints = NumPoints
                .ZMin = ZMin
                .ZMax = ZMax
                .YMin = YMin
                .YMax = YMax
                .XMin = XMin
                .XMax = XMax
                .ZIntsOnly = ZIntsOnly
                .YIntsOnly = YIntsOnly
                .XIntsOnly = XIntsOnly
            End With
            Return Copy
        End Function
    End Structure
   
    ''' <summary>
    ''' Holds a header value and an array of contour lines, and can copy the whole array item by
    ''' item.
    ''' </summary>
    Structure ContourPlotList
        Implements ICloneable

        Public Header As Integer
        Public Items() As ContourLine


        '************************************************************************
        Function Clone() As Object Implements ICloneable.Clone

            ' Ptr is a fresh local structure, so its Items stays Nothing unless the source has an
            ' array.
            Dim Ptr As ContourPlotList

            Ptr.Header = Header

            Dim iUpper As Integer
            Dim i As Integer

            ' When Items is Nothing, the copy also has Items as Nothing rather than an empty
            ' array.
            If Not (Items Is Nothing) Then

                ' For an empty array, GetUpperBound returns -1, so the copy gets an empty array
                ' and the loop does not run.
                iUpper = Items.GetUpperBound(0)
                ReDim Ptr.Items(iUpper)

                For i = 0 To iUpper

                    ' Each line is copied through its own Clone and cast back from Object, so the
                    ' copy does not share line instances with the source.
                    Ptr.Items(i) = CType(Items(i).Clone, ContourLine)

                Next i

            End If

            ' The copy is returned boxed as Object, as ICloneable requires, and callers cast it
            ' back to ContourPlotList.
            Return Ptr

        End Function

    End Structure

End Module
End Namespace
