' Reads and writes a pie chart's settings as one text record. Load splits the text on
' ReportSettings.ChDel. With more than ten fields it resets the nested parts and reads every field
' in a fixed order; otherwise it falls back to SetDefaults. Serialize writes the same fields in
' the same order, so the two methods must change together. Counts read early, NumLines and
' NumOrder, decide how many later fields belong to the Line and Order arrays.
Namespace Charting
Partial Module ChartStructures

    Partial Structure PieChartType
        Dim NumItems As Integer
        Dim NumSymRefs As Integer
        ''' <summary>
        ''' Stored and written as doubles, unlike the six counts read first, which CInt rounds to
        ''' Integer.
        ''' </summary>
        Dim Xfactor As Double
        Dim Yfactor As Double

        Friend Sub Load(ByVal text As String)

            Dim i As Integer
            Dim c() As String = {StringTable2.GetText(2624)}

            ' ParseFields returns the number of fields found in text. The code below reads them
            ' from c starting at index 1.
            i = LineParser.ParseFields(text, ReportSettings.ChDel, c)
            ' More than ten fields counts as a full record. Ten or fewer is treated as too short
            ' and replaced by defaults.
            If i > 10 Then GoTo 10

            Call SetDefaults()
            Exit Sub

10:
            Dim j As Integer
            Dim k As Integer

            j = 0
            ' Resets the axes, grid lines, legend, labels, plot data and meta before any field is
            ' read, so each part starts from its initial state.
            ChartHelpers.InitializeAxes(3, Axis)
            ReDim GridLine1(1)
            ReDim GridLine2(1)
            Legend.Initialize()
            Labs.Initialize()
            ' Must run before PD.Load below, because that Load writes Margin and the grid-line
            ' arrays by index and needs them allocated.
            ChartSymbolHelper.InitializePiePlotData(PD)
            Meta.Initialize()

            '************************************
            j = j + 1
            Version = CInt(ColorConversion.ToDouble2(c(j)))
            j = j + 1
            NumItems = CInt(ColorConversion.ToDouble2(c(j)))
            j = j + 1
            NumLines = CInt(ColorConversion.ToDouble2(c(j)))
            j = j + 1
            NumOrder = CInt(ColorConversion.ToDouble2(c(j)))
            j = j + 1
            NumSyms = CInt(ColorConversion.ToDouble2(c(j)))
            j = j + 1
            NumSymRefs = CInt(ColorConversion.ToDouble2(c(j)))
            j = j + 1
            ' Axes are stored in the order 2, 3, 0, 1, and Serialize uses the same order.
            Axis(2).ParseFromString(c(j))
            j = j + 1
            Axis(3).ParseFromString(c(j))
            j = j + 1
            Axis(0).ParseFromString(c(j))
            j = j + 1
            Axis(1).ParseFromString(c(j))

            ' ReDim gives indices 0 to NumLines, but only 1 to NumLines are read. For NumLines = 2
            ' the next two fields go to Line(1) and Line(2).
            ReDim Line(NumLines)
            For k = 1 To NumLines
                j = j + 1
                Line(k).ParseFromString(c(j))
            Next
            j = j + 1
            GridLine1(0).Parse(c(j))
            j = j + 1
            GridLine1(1).Parse(c(j))
            j = j + 1
            GridLine2(0).Parse(c(j))
            j = j + 1
            GridLine2(1).Parse(c(j))
            j = j + 1
            Labs.ParseFourTitles(c(j))

            j = j + 1
            Legend.Initialize(3, c(j), 17)              '3 of these
            j = j + 1
            LegendLabelsOut.Deserialize(3, c(j))
            j = j + 1
            LegendLabelsValues.Deserialize(3, c(j))
            j = j + 1
            LegendLabelsPercents.Deserialize(3, c(j))

            j = j + 1
            ConnectingLines.Parse(c(j))

            j = j + 1
            Meta.Parse(c(j))
            ' Order holds NumOrder + 1 entries, 0 to NumOrder, so NumOrder = 1 consumes two
            ' fields.
            ReDim Order(NumOrder)
            For k = 0 To NumOrder
                j = j + 1
                Order(k) = CInt(ColorConversion.ToDouble2(c(j)))
            Next
            j = j + 1
            ' The whole plot-data record sits in this one field, and PiePlotDataType.Load splits
            ' it again on ReportSettings.ChDel2.
            PD.Load(c(j))
            j = j + 1
            SliceFill.ParseText(c(j))
            j = j + 1
            SliceBorder.Parse(c(j))
            j = j + 1
            SliceOffset.LoadFromString(c(j))
            j = j + 1
            SliceSize.LoadFromString(c(j))
            j = j + 1
            ExtraSymbols.Deserialize(c(j))

            j = j + 1
            Xfactor = ColorConversion.ToDouble2(c(j))
            j = j + 1
            Yfactor = ColorConversion.ToDouble2(c(j))

            j = j + 1
            ' With NumLines = 2 and NumOrder = 1 the record holds 34 fields, and this one is the
            ' last.
            Ex.Parse(c(j))
            '************************************
            Exit Sub

        End Sub

        Friend Function Serialize() As String

            Dim c As String
            Dim i As Integer
            Dim d As String


            i = 0
            d = ReportSettings.ChDel
            ' Fields are joined with ChDel in exactly the order Load reads them. A field added
            ' here must be read at the same position there.
            c = Version.ToString
            c = c & d & NumItems.ToString
            c = c & d & NumLines.ToString
            c = c & d & NumOrder.ToString
            c = c & d & NumSyms.ToString
            c = c & d & NumSymRefs.ToString
            c = c & d & Axis(2).Serialize
            c = c & d & Axis(3).Serialize
            c = c & d & Axis(0).Serialize
            c = c & d & Axis(1).Serialize
            ' Starts at 1 to match Load, which fills only Line(1) to Line(NumLines).
            For i = 1 To NumLines
                c = c & d & Line(i).Serialize
            Next
            c = c & d & GridLine1(0).Serialize
            c = c & d & GridLine1(1).Serialize
            c = c & d & GridLine2(0).Serialize
            c = c & d & GridLine2(1).Serialize
            c = c & d & Labs.Serialize
            c = c & d & Legend.Serialize
            c = c & d & LegendLabelsOut.Serialize
            c = c & d & LegendLabelsValues.Serialize
            c = c & d & LegendLabelsPercents.Serialize
            c = c & d & ConnectingLines.Serialize
            c = c & d & Meta.Serialize
            ' Writes NumOrder + 1 values, the same count Load reads back into Order.
            For i = 0 To NumOrder
                c = c & d & Order(i).ToString
            Next
            c = c & d & PD.ToSettingsString
            c = c & d & SliceFill.Serialize
            c = c & d & SliceBorder.Serialize
            c = c & d & SliceOffset.Serialize
            c = c & d & SliceSize.Serialize
            c = c & d & ExtraSymbols.Serialize
            c = c & d & Xfactor.ToString
            c = c & d & Yfactor.ToString
            c = c & d & Ex.Serialize
            Serialize = c

        End Function

    End Structure


End Module
End Namespace
