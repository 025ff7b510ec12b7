' Restores a box-plot-family chart's settings from one delimited text record and derives display
' state from them. LoadParameters splits the record into fields and resets the axes, gridline
' arrays and sub-objects. It then reads the fields strictly in sequence through a running index,
' so the reading order must match the order the record was written in. Once Order is read, it
' calls BuildSubOrder, which first calls SetPlotTypeAndFactors to map Formtype to a plot kind,
' title and factor count, then keeps only the order entries relevant to that kind.
' SetAxisLabelLayout reads PD.Orientation, which LoadParameters fills from the record, so it
' belongs after loading.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module BoxPlotModule
    Partial Public Structure BoxPlotStructure
        Implements ICloneable

        ''' <summary>
        ''' Maps each Frm1/Frm2 pair of form types to one plot kind and title, and each Frm1 variant
        ''' to one factor and each Frm2 variant to two. Example: HistogramFrm2 gives HistPt and
        ''' NumFactors = 2.
        ''' </summary>
        Friend Sub SetPlotTypeAndFactors()
            ' A Formtype matching none of these cases leaves PlotType and PlotTitle as they were,
            ' because this Select has no Case Else.
            Select Case Formtype
                Case _FormType.ComboFrm1, _FormType.ComboFrm2
                    PlotType = BarChartRenderer.PlotKind.ComboPt
                    PlotTitle = StringTable2.GetText(532523)
                Case _FormType.BoxPlotFrm1, _FormType.BoxPlotFrm2
                    PlotType = BarChartRenderer.PlotKind.BoxPt
                    PlotTitle = StringTable2.GetText(38951)
                Case _FormType.ErrorBarFrm1, _FormType.ErrorBarFrm2
                    PlotType = BarChartRenderer.PlotKind.ErrBarPt
                    PlotTitle = StringTable2.GetText(94568)
                Case _FormType.DensityPlotFrm1, _FormType.DensityPlotFrm2
                    PlotType = BarChartRenderer.PlotKind.DensityPt
                    PlotTitle = StringTable2.GetText(94599)
                Case _FormType.DotPlotFrm1, _FormType.DotPlotFrm2
                    PlotType = BarChartRenderer.PlotKind.DotPt
                    PlotTitle = StringTable2.GetText(39093)
                Case _FormType.HistogramFrm1, _FormType.HistogramFrm2
                    PlotType = BarChartRenderer.PlotKind.HistPt
                    PlotTitle = StringTable2.GetText(39110)
                Case _FormType.PercentileFrm1, _FormType.PercentileFrm2
                    PlotType = BarChartRenderer.PlotKind.PctlPt
                    PlotTitle = StringTable2.GetText(94537)
            End Select

            ' Factor count depends only on the variant suffix; unknown form types fall back to one
            ' factor rather than keeping the previous value.
            Select Case Formtype
                Case _FormType.HistogramFrm1, _FormType.PercentileFrm1, _FormType.DotPlotFrm1, _FormType.ErrorBarFrm1, _FormType.DensityPlotFrm1, _FormType.BoxPlotFrm1, _FormType.ComboFrm1
                    NumFactors = 1
                Case _FormType.HistogramFrm2, _FormType.PercentileFrm2, _FormType.DotPlotFrm2, _FormType.ErrorBarFrm2, _FormType.DensityPlotFrm2, _FormType.BoxPlotFrm2, _FormType.ComboFrm2
                    NumFactors = 2
                Case Else
                    NumFactors = 1
            End Select
        End Sub

        ''' <summary>
        ''' Filters Order into SubOrder and keeps each kept entry's original position in
        ''' SubOrderIndexes. Example: Order = {11, 13, 16} with PlotType BoxPt keeps 11 (box) and 16
        ''' (always kept) but drops 13 (dot), giving SubOrder {11, 16}, SubOrderIndexes {0, 2} and
        ''' NumOrderDisplayed = 1.
        ''' </summary>
        Friend Sub BuildSubOrder()
            Dim a As Boolean
            Dim x As Integer
            ' x is the index of the last kept entry; it stays -1 when nothing is kept.
            x = -1
            ' Both arrays start at the largest possible size, NumOrder + 1 elements, and are
            ' trimmed after the loop.
            ReDim SubOrder(NumOrder)
            ReDim SubOrderIndexes(NumOrder)

            ' PlotType must reflect the current Formtype before any entry is tested against it.
            SetPlotTypeAndFactors()
            For O As Integer = 0 To NumOrder
                a = False
                Select Case Order(O)
                    Case 10 'Percentile
                        ' A combo plot keeps every plot-specific entry, so with ComboPt nothing in
                        ' Order is dropped.
                        a = (PlotType = BarChartRenderer.PlotKind.PctlPt) Or (PlotType = BarChartRenderer.PlotKind.ComboPt)
                    Case 11 'Box Plot
                        a = (PlotType = BarChartRenderer.PlotKind.BoxPt Or (PlotType = BarChartRenderer.PlotKind.ComboPt))
                    Case 12 'Density
                        a = (PlotType = BarChartRenderer.PlotKind.DensityPt) Or (PlotType = BarChartRenderer.PlotKind.ComboPt)
                    Case 13 'Dot Plot
                        a = (PlotType = BarChartRenderer.PlotKind.DotPt) Or (PlotType = BarChartRenderer.PlotKind.ComboPt)
                    Case 14 'ErrorBar
                        a = (PlotType = BarChartRenderer.PlotKind.ErrBarPt) Or (PlotType = BarChartRenderer.PlotKind.ComboPt)
                    Case 15 'Histogram
                        a = (PlotType = BarChartRenderer.PlotKind.HistPt) Or (PlotType = BarChartRenderer.PlotKind.ComboPt)
                    ' Codes 16, 17 and any other unlisted code are kept whatever the plot kind.
                    Case 16
                        a = True
                    Case 17
                        a = True
                    Case Else
                        a = True
                End Select
                If a Then
                    x = x + 1
                    SubOrderIndexes(x) = O
                    SubOrder(x) = Order(O)
                End If
            Next
            ' Trims both arrays to the kept count; with x = -1, VB produces empty arrays and
            ' NumOrderDisplayed becomes -1.
            ReDim Preserve SubOrderIndexes(x)
            ReDim Preserve SubOrder(x)
            NumOrderDisplayed = x
        End Sub

        ''' <summary>
        ''' Orientation 1 gives axes 0 and 1 layout 1 and axes 2 and 3 layout 0, and orientation 0
        ''' swaps them. Each axis's reference label always gets the same layout as its main label.
        ''' Any other orientation value leaves all eight layouts unchanged.
        ''' </summary>
        Friend Sub SetAxisLabelLayout()
            Select Case PD.Orientation
                Case 1
                    Axis(0).Label.LayType = 1
                    Axis(1).Label.LayType = 1
                    Axis(3).Label.LayType = 0
                    Axis(2).Label.LayType = 0
                    Axis(0).Ref.Label.LayType = 1
                    Axis(1).Ref.Label.LayType = 1
                    Axis(3).Ref.Label.LayType = 0
                    Axis(2).Ref.Label.LayType = 0
                Case 0
                    Axis(0).Label.LayType = 0
                    Axis(1).Label.LayType = 0
                    Axis(3).Label.LayType = 1
                    Axis(2).Label.LayType = 1
                    Axis(0).Ref.Label.LayType = 0
                    Axis(1).Ref.Label.LayType = 0
                    Axis(3).Ref.Label.LayType = 1
                    Axis(2).Ref.Label.LayType = 1
            End Select
        End Sub

        ''' <summary>
        ''' Version and FL are used only for the fallback to InitializeForm. Every other value comes
        ''' from Q, whose fields are read in a fixed order, so adding or moving a field here means
        ''' changing the writer to match.
        ''' </summary>
        Friend Sub LoadParameters(ByVal Version As Integer, ByVal FL As _ProcDataInputType, ByVal Q As String)
            Dim S() As String
            Dim Z As Integer
            Dim O As Integer
            Dim K As Integer
            Dim R As Integer
            ReDim S(0)
            S(0) = StringTable2.GetText(2624)
            ' Z is the field count returned by the parser; S is passed in so the parser can fill
            ' it with the split fields.
            Z = LineParser.ParseFields(Q, ReportSettings.cPasteMark, S)
            ' Records with ten or fewer fields are not read at all; the form is initialised from
            ' defaults and nothing below runs.
            If Z <= 10 Then 'If less then this then not used
                Call InitializeForm(Version, FL)
                Exit Sub
            End If
            ' O is incremented before every read, so field 0 is skipped and the first value taken
            ' is S(1).
            O = 0
            ChartHelpers.InitializeAxes(3, Axis)

            ' Each of these arrays gets exactly two elements because two fields are read into each
            ' one further down.
            ReDim GridLine1(1)
            ReDim GridLine2(1)
            ReDim Box.Side(1)

            Legend.Initialize() 'Initialize the structure
            Labs.Initialize() 'Initialize the structure
            PD.Initialize()
            Meta.Initialize()
            O = O + 1
            ' This stores the version found in the record, which is separate from the Version
            ' parameter used only in the fallback.
            Me.Version = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            NumFactors = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            Formtype = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            NumItems = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            ' NumLines controls how many line fields are read at the loop below, so it must be
            ' read correctly or every later field shifts.
            NumLines = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            ' NumOrder is read here but used only later, to size Order and count its fields.
            NumOrder = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            NumSyms = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            NumSymRefs = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            ' Axes are stored in the order 2, 3, 0, 1, not by index.
            Axis(2).ParseFromString(S(O))
            O = O + 1
            Axis(3).ParseFromString(S(O))
            O = O + 1
            Axis(0).ParseFromString(S(O))
            O = O + 1
            Axis(1).ParseFromString(S(O))
            O = O + 1
            Box.Side(0).BorderLine.Parse(S(O))
            O = O + 1
            Box.Side(1).BorderLine.Parse(S(O))
            O = O + 1
            Box.ReadPrivate(S(O))
            O = O + 1
            Box.Side(0).BoxFill.ParseText(S(O))
            O = O + 1
            Box.Side(1).BoxFill.ParseText(S(O))
            O = O + 1
            GapGroup = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            GapSubgroup = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            GapAddedPlots = CInt(ColorConversion.ToDouble2(S(O)))

            O = O + 1
            OverlayAddedPlots = CInt(ColorConversion.ToDouble2(S(O)))

            O = O + 1
            DataLabel.ParseFromString(S(O))
            O = O + 1
            DataLabelPosition = CInt(ColorConversion.ToDouble2(S(O)))

            O = O + 1
            Box.Side(0).Crossbar.Parse(S(O))
            O = O + 1
            Box.Side(1).Crossbar.Parse(S(O))
            O = O + 1
            Box.Side(0).CrossbarTick = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            Box.Side(1).CrossbarTick = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            Box.Side(0).CrossbarPct = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            Box.Side(1).CrossbarPct = CInt(ColorConversion.ToDouble2(S(O)))

            ' Line gets NumLines + 1 elements, but the loop starts at 1, so element 0 keeps its
            ' default value; NumLines = 0 reads no fields.
            ReDim Line(NumLines)
            For K = 1 To NumLines
                O = O + 1
                Line(K).ParseFromString(S(O))
            Next

            O = O + 1
            Box.Side(0).Whisker.Parse(S(O))
            O = O + 1
            Box.Side(1).Whisker.Parse(S(O))
            O = O + 1
            Box.Side(0).ConnectBetween.Parse(S(O))
            O = O + 1
            Box.Side(1).ConnectBetween.Parse(S(O))
            O = O + 1
            Box.Side(0).ConnectWithin.Parse(S(O))
            O = O + 1
            Box.Side(1).ConnectWithin.Parse(S(O))
            O = O + 1
            Box.ConnectBetween50.Parse(S(O))
            O = O + 1
            Box.ConnectWithin50.Parse(S(O))
            O = O + 1
            Box.ConnectBetweenMeans.Parse(S(O))
            O = O + 1
            Box.ConnectWithinMeans.Parse(S(O))
            O = O + 1
            GridLine1(0).Parse(S(O))
            O = O + 1
            GridLine1(1).Parse(S(O))
            O = O + 1
            GridLine2(0).Parse(S(O))
            O = O + 1
            GridLine2(1).Parse(S(O))

            O = O + 1
            Grid75.Parse(S(O))
            O = O + 1
            Grid50.Parse(S(O))
            O = O + 1
            Grid25.Parse(S(O))
            O = O + 1
            Labs.ParseFourTitles(S(O))
            ' R is set just before the legend call and passed to it together with the next field.
            R = 3
            O = O + 1
            Legend.Initialize(R, S(O), 17)


            O = O + 1
            LegendBP.Parse(S(O))

            O = O + 1
            MedianLine.Parse(S(O))
            O = O + 1
            MedianSymbols.Deserialize(S(O))
            O = O + 1
            Meta.Parse(S(O))

            ' The loop reads NumOrder + 1 fields, one per Order element, so NumOrder = 0 still
            ' consumes one field.
            ReDim Order(NumOrder)
            For K = 0 To NumOrder
                O = O + 1
                Order(K) = CInt(ColorConversion.ToDouble2(S(O)))
            Next
            ' Runs here because it needs only Formtype and Order, both already loaded; nothing
            ' read after this point affects it.
            BuildSubOrder()

            O = O + 1
            PD.ParseText(S(O))
            O = O + 1
            PTile.ReadPrivate(S(O))
            O = O + 1
            Box.Side(0).OutlierMildSymbols.Deserialize(S(O))
            O = O + 1
            Box.Side(1).OutlierMildSymbols.Deserialize(S(O))
            O = O + 1
            Box.Side(0).OutlierSevereSymbols.Deserialize(S(O))
            O = O + 1
            Box.Side(1).OutlierSevereSymbols.Deserialize(S(O))
            O = O + 1
            DotPlot.Deserialize(S(O))
            O = O + 1
            ExtraSymbols.Deserialize(S(O))

            O = O + 1
            ' Falls back to 0 when the converted value is not usable as a double.
            Xfactor = MathHelper.ToDoubleOrDefault(ColorConversion.ToDouble2(S(O)), 0)

            O = O + 1
            Yfactor = MathHelper.ToDoubleOrDefault(ColorConversion.ToDouble2(S(O)), 0)

            O = O + 1
            Ex.Parse(S(O))

            O = O + 1
            ' The density settings are read as a fixed block of thirteen consecutive fields.
            Density.Version = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            Density.Active = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            Density.NumCalcPoints = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            Density.IntWidthMethod = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            Density.IntWidthPctRange = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            Density.SmoothMethod = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            Density.Shape = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            Density.PercentWidth = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            Density.ShowDensity = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            Density.ShowFill = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            Density.ShowBorder = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            Density.Border.Parse(S(O))
            O = O + 1
            Density.Fill.ParseText(S(O))

            '++++++++++++++++ Error Bar plot ++++++++++++++++
            O = O + 1
            ' The error-bar file version is read first because it decides whether the extra fields
            ' after HP are present.
            ErrBar.FileVersion = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            ErrBar.Active = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            ErrBar.LineDirection = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            ' Multiplier, CILevel and the two percentiles are kept as raw strings rather than
            ' converted to numbers.
            ErrBar.Multiplier = S(O)
            O = O + 1
            ErrBar.ErrorBarType = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            ErrBar.PercentWidth = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            ErrBar.CrossbarPercentWidth = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            ErrBar.ShowBorder = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            ErrBar.ShowCrossBar = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            ErrBar.ShowErrorBar = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            ErrBar.ShowFill = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            ErrBar.ShowLine = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            ' The number is converted to the _ParentCustom enumeration; CInt rounds halves to
            ' even, so 2.5 becomes 2.
            ErrBar.LineSource = CType(CInt(ColorConversion.ToDouble2(S(O))), _ParentCustom)
            O = O + 1
            ErrBar.ShowSymbol = CInt(ColorConversion.ToDouble2(S(O)))
            O = O + 1
            ErrBar.Border.Parse(S(O))
            O = O + 1
            ErrBar.Fill.ParseText(S(O))
            O = O + 1
            ErrBar.Line.Parse(S(O))
            O = O + 1
            ErrBar.Sym.Deserialize(S(O))
            O = O + 1
            ' HP is read before the version-gated block, so in newer records the extra error-bar
            ' fields follow it.
            HP.ReadPrivate(S(O))
            ' With a file version below 1 the record ends at HP, and these nine error-bar fields
            ' keep whatever values they already had.
            If ErrBar.FileVersion >= 1 Then
                O = O + 1
                ErrBar.CenterType = CInt(ColorConversion.ToDouble2(S(O)))
                O = O + 1
                ErrBar.ShowRawSymbol = CInt(ColorConversion.ToDouble2(S(O)))
                O = O + 1
                ErrBar.JitterRawData = CInt(ColorConversion.ToDouble2(S(O)))
                O = O + 1
                ErrBar.RawDataPercentJitter = CInt(ColorConversion.ToDouble2(S(O)))
                O = O + 1
                ErrBar.RawSym.Deserialize(S(O))
                O = O + 1
                ErrBar.ErrorBarTypeMedian = CInt(ColorConversion.ToDouble2(S(O)))
                O = O + 1
                ErrBar.CILevel = S(O)
                O = O + 1
                ErrBar.PercentileLow = S(O)
                O = O + 1
                ErrBar.PercentileHigh = S(O)
            End If
        End Sub


    End Structure

End Module
End Namespace
