' Turns a contour plot's settings into one delimited text record and reads them back, and makes
' deep copies of the gradient legend, the plot input and the plot layout structures. The text
' format is purely positional: LoadFromString takes fields in the exact order ToDataString writes
' them, so the two lists must change together. The gradient legend is written as a single field of
' the contour record. It uses SubFieldDelimiter internally, while the outer record uses
' FieldDelimiter. Each Clone copies nested structures through their own Clone and copies arrays
' only when they exist.
Namespace Charting
Partial Module ContourRenderer
    Partial Public Structure ContourPlotType

        'Customized Attributes

        'Data Symbol Variables

        'Custom Contour Levels

        'GradientFill attributes

        'Gradient Legend attributes

        Friend Sub LoadFromString(ByVal s As String)
            ' Rebuilds the whole plot from a record made by ToDataString. A local counter, iField,
            ' steps forward once per field. Any field added to or removed from ToDataString must
            ' be mirrored here at the same position, or every later field shifts onto the wrong
            ' member.
            Dim i As Integer
            Dim iField As Integer
            ' The array is passed to ParseFields, and the field count it returns decides below
            ' whether anything is read from it.
            Dim TString() As String = {ResourceStrings.GetString(2624)}
            Dim NumFields As Integer

            ' The full record has 38 + NumLines + NumOrder fields. For example, NumLines = 2 and
            ' NumOrder = 3 give 10 + 2 + 8 + 4 + 19 = 43 fields.
            NumFields = LineParser.ParseFields(s, Tolerances.FieldDelimiter, TString)
            ' Ten fields are only enough for the six counts and four axes. A record of that size
            ' or smaller is treated as no record at all, and the plot falls back to
            ' InitializeDefaults with nothing parsed.
            If NumFields <= 10 Then
                InitializeDefaults()
                Return
            End If
            ' Reads begin at index 1, because iField is incremented before each use.
            iField = 0

            ' The axes, grid line pairs, legend, labels, plot data and meta block are reset before
            ' any field is applied. Each grid line array is given upper bound 1, so it holds
            ' exactly the two entries parsed below.
            ChartHelpers.InitializeAxes(3, Axis)
            ReDim GridLine1(1)
            ReDim GridLine2(1)

            Legend.Initialize()
            Labs.Clear()
            PlotData.Initialize()
            Meta.Initialize()
            iField = iField + 1
            Version = CInt(ColorConversion.ToDouble2(TString(iField)))
            iField = iField + 1
            NumItems = CInt(ColorConversion.ToDouble2(TString(iField)))
            iField = iField + 1
            NumLines = CInt(ColorConversion.ToDouble2(TString(iField)))
            iField = iField + 1
            NumOrder = CInt(ColorConversion.ToDouble2(TString(iField)))
            iField = iField + 1
            NumSyms = CInt(ColorConversion.ToDouble2(TString(iField)))
            iField = iField + 1
            NumSymRefs = CInt(ColorConversion.ToDouble2(TString(iField)))

            'Contour Axes
            iField = iField + 1
            ' The axes are stored in the order 2, 3, 0, 1, not by index. ToDataString writes them
            ' in the same order.
            Axis(2).ParseFromString(TString(iField))
            iField = iField + 1
            Axis(3).ParseFromString(TString(iField))
            iField = iField + 1
            Axis(0).ParseFromString(TString(iField))
            iField = iField + 1
            Axis(1).ParseFromString(TString(iField))
            ' Line gets upper bound NumLines, but only elements 1 to NumLines are filled. With
            ' NumLines = 3 the array has four elements, three fields are consumed, and Line(0) is
            ' not parsed.
            ReDim Line(NumLines)

            For i = 1 To NumLines
                iField = iField + 1
                Line(i).ParseFromString(TString(iField))
            Next
            iField = iField + 1
            ' The two grid line groups take two fields each, in the order GridLine1(0),
            ' GridLine1(1), GridLine2(0), GridLine2(1).
            GridLine1(0).Parse(TString(iField))
            iField = iField + 1
            GridLine1(1).Parse(TString(iField))
            iField = iField + 1
            GridLine2(0).Parse(TString(iField))
            iField = iField + 1
            GridLine2(1).Parse(TString(iField))
            iField = iField + 1
            Labs.ParseFourTitles(TString(iField))
            iField = iField + 1
            Legend.Initialize(3, TString(iField), 17)
            iField = iField + 1
            LegendValueFormat.Deserialize(TString(iField))
            iField = iField + 1
            Meta.Parse(TString(iField))
            ' Order runs from 0 to NumOrder inclusive, so NumOrder = 3 consumes four fields. This
            ' differs from Line, which starts at 1.
            ReDim Order(NumOrder)
            For i = 0 To NumOrder
                iField = iField + 1
                Order(i) = CInt(ColorConversion.ToDouble2(TString(iField)))
            Next
            iField = iField + 1
            ' PlotData, ContourLines, ExtraSymbols, DataLimits and ZAxis each take one whole field
            ' and parse it with their own routine.
            PlotData.LoadFromString(TString(iField))
            iField = iField + 1
            ContourLines.Parse(TString(iField))
            iField = iField + 1
            ExtraSymbols.Deserialize(TString(iField))

            iField = iField + 1
            DataLimits.LoadFromString(TString(iField))
            iField = iField + 1
            ZAxis.ParseFromString(TString(iField))
            iField = iField + 1
            ' ObsPerGridPt is rounded to an Integer. SmoothFactor on the next field keeps its full
            ' Double value.
            ObsPerGridPt = CInt(ColorConversion.ToDouble2(TString(iField)))
            iField = iField + 1
            SmoothFactor = ColorConversion.ToDouble2(TString(iField))

            'Data Symbols
            iField = iField + 1
            ShowDataSymbol = CInt(ColorConversion.ToDouble2(TString(iField)))
            iField = iField + 1
            DataSymbol.ParseFromString(TString(iField))

            'CustomContourVals
            iField = iField + 1
            ' The custom contour values are kept as the raw field text, with no parsing at this
            ' point.
            CustomContourVals = TString(iField)
            iField = iField + 1
            ContourValLabs.ParseSettings(TString(iField))

            'Gradient Fill attributes
            iField = iField + 1
            ' The show flag and the transparency, resolution and range type are rounded to
            ' Integer. The custom range minimum and maximum stay Double.
            ShowGradientFill = CInt(ColorConversion.ToDouble2(TString(iField)))
            iField = iField + 1
            GradientFill.Deserialize(TString(iField))
            iField = iField + 1
            GradientTransparency = CInt(ColorConversion.ToDouble2(TString(iField)))
            iField = iField + 1
            GradientResolution = CInt(ColorConversion.ToDouble2(TString(iField)))
            iField = iField + 1
            GradientRangeType = CInt(ColorConversion.ToDouble2(TString(iField)))
            iField = iField + 1
            GradientRangeCustomMin = ColorConversion.ToDouble2(TString(iField))
            iField = iField + 1
            GradientRangeCustomMax = ColorConversion.ToDouble2(TString(iField))

            'Gradient Legend attributes
            iField = iField + 1
            ' The gradient legend is the last field. It carries its own sub-fields, which
            ' GradientLegend.LoadFromString splits on SubFieldDelimiter.
            GradientLegend.LoadFromString(TString(iField))
        End Sub

        ''' <summary>
        ''' Builds the record that LoadFromString reads, joining every field with FieldDelimiter in
        ''' one fixed order. No delimiter comes before the first value (Version), which is why the
        ''' reader starts at its first field index.
        ''' </summary>
        Friend Function ToDataString() As String
            Dim s As String
            Dim j As Integer
            Dim Delim As String
            Dim i As Integer

            j = 0
            Delim = Tolerances.FieldDelimiter

            'Developers, add variables to export following this pattern.
            s = Version.ToString
            ' NumLines and NumOrder are written early because the reader needs them to know how
            ' many Line and Order fields follow.
            s = s & Delim & NumItems.ToString
            s = s & Delim & NumLines.ToString
            s = s & Delim & NumOrder.ToString
            s = s & Delim & NumSyms.ToString
            s = s & Delim & NumSymRefs.ToString
            ' The axis order 2, 3, 0, 1 matches the order LoadFromString parses them.
            s = s & Delim & Axis(2).Serialize
            s = s & Delim & Axis(3).Serialize
            s = s & Delim & Axis(0).Serialize
            s = s & Delim & Axis(1).Serialize

            ' Only Line(1) to Line(NumLines) are written. This mirrors the reader, which fills the
            ' same range.
            For j = 1 To NumLines
                s = s & Delim & Line(j).SerializeToString
            Next
            s = s & Delim & GridLine1(0).Serialize
            s = s & Delim & GridLine1(1).Serialize
            s = s & Delim & GridLine2(0).Serialize
            s = s & Delim & GridLine2(1).Serialize
            s = s & Delim & Labs.Serialize
            s = s & Delim & Legend.Serialize
            s = s & Delim & LegendValueFormat.Serialize
            s = s & Delim & Meta.Serialize
            ' Writes NumOrder + 1 entries, from index 0 to NumOrder, matching the inclusive loop
            ' in LoadFromString.
            For i = 0 To NumOrder
                s = s & Delim & Order(i).ToString
            Next
            s = s & Delim & PlotData.SerializeToString
            s = s & Delim & ContourLines.Serialize
            s = s & Delim & ExtraSymbols.Serialize
            s = s & Delim & DataLimits.SerializeToString
            s = s & Delim & ZAxis.Serialize
            s = s & Delim & ObsPerGridPt.ToString
            s = s & Delim & SmoothFactor.ToString
            s = s & Delim & ShowDataSymbol.ToString
            s = s & Delim & DataSymbol.SerializeToString
            ' CustomContourVals is appended as it stands, with no conversion, and is read back as
            ' one field.
            s = s & Delim & CustomContourVals
            s = s & Delim & ContourValLabs.ToSettingsString

            'Gradient Fill Syntax
            s = s & Delim & ShowGradientFill.ToString
            s = s & Delim & GradientFill.Serialize
            s = s & Delim & GradientTransparency.ToString
            s = s & Delim & GradientResolution.ToString
            s = s & Delim & GradientRangeType.ToString
            s = s & Delim & GradientRangeCustomMin.ToString
            s = s & Delim & GradientRangeCustomMax.ToString

            'Gradient Legend
            s = s & Delim & GradientLegend.ToDataString

            ToDataString = s
        End Function
    End Structure

    ''' <summary>
    ''' Settings for the gradient colour legend. Only some of its members are persisted. Left, Top,
    ''' TitleLeft, LabelLeft, NumGradientLabels, GradientLabels, GradientLabelValues, LabelMaxLength
    ''' and LabelMaxHeight are not written by ToDataString or read by LoadFromString, so they are
    ''' carried only by Clone.
    ''' </summary>
    <Serializable()> _
    Public Structure GradientLegendStructure
        Implements ICloneable
        Public Version As Integer
        Public ShowGradientLegend As Integer
        Public Location As Integer
        Public Width As Integer
        Public ShowFrame As Integer
        Public Line As ChartStructures.LineGroupsStructure
        Public LineAddEnds As ChartStructures.LineAddEndsType
        Public ShowTitle As Integer
        Public Title As ChartStructures.TextLineStructure
        Public TitleLocation As Integer
        Public TitleOrientation As Integer
        Public ShowLabels As Integer
        Public Label As ChartStructures.TextLineStructure
        Public LabelFormat As ChartStructures.NumberFormatStructure
        Public LabelLocation As Integer
        Public LabelType As Integer
        Public LabelNumber As Integer
        ''' <summary>
        ''' The label range bounds and the label list are stored as text and are never converted to
        ''' numbers during loading.
        ''' </summary>
        Public LabelNumberMin As String
        Public LabelNumberMax As String
        Public LabelList As String
        Public LeftMargin As Integer
        Public RightMargin As Integer
        Public TitleLeftMargin As Integer
        Public TitleRightMargin As Integer
        Public LabelLeftMargin As Integer
        Public LabelRightMargin As Integer
        ''' <summary>
        ''' These layout members are left unchanged by LoadFromString, including on the default
        ''' branch.
        ''' </summary>
        Public Left As Integer
        Public Top As Integer
        Public TitleLeft As Integer
        Public LabelLeft As Integer
        Public NumGradientLabels As Integer
        Public GradientLabels() As String
        Public GradientLabelValues() As Double
        Public LabelMaxLength As Single
        Public LabelMaxHeight As Single

        ''' <summary>
        ''' Returns an independent copy. Scalars and strings are assigned directly, and nested
        ''' structures go through their own Clone. A plain assignment of a structure would leave any
        ''' arrays inside it shared with the original.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim s As New GradientLegendStructure
            s.Version = Version
            s.ShowGradientLegend = ShowGradientLegend
            s.Location = Location
            s.Width = Width
            s.ShowFrame = ShowFrame
            s.Line = CType(Line.Clone, ChartStructures.LineGroupsStructure)
            s.LineAddEnds = CType(LineAddEnds.Clone, ChartStructures.LineAddEndsType)
            s.ShowTitle = ShowTitle
            s.Title = CType(Title.Clone, ChartStructures.TextLineStructure)
            s.TitleLocation = TitleLocation
            s.TitleOrientation = TitleOrientation
            s.ShowLabels = ShowLabels
            s.Label = CType(Label.Clone, ChartStructures.TextLineStructure)
            s.LabelFormat = CType(LabelFormat.Clone, ChartStructures.NumberFormatStructure)
            s.LabelLocation = LabelLocation
            s.LabelType = LabelType
            s.LabelNumber = LabelNumber
            s.LabelNumberMin = LabelNumberMin
            s.LabelNumberMax = LabelNumberMax
            s.LabelList = LabelList
            s.LeftMargin = LeftMargin
            s.RightMargin = RightMargin
            s.TitleLeftMargin = TitleLeftMargin
            s.TitleRightMargin = TitleRightMargin
            s.LabelLeftMargin = LabelLeftMargin
            s.LabelRightMargin = LabelRightMargin
            s.Left = Left
            s.Top = Top
            s.TitleLeft = TitleLeft
            s.LabelLeft = LabelLeft
            s.NumGradientLabels = NumGradientLabels
            ' The label arrays are copied only when present. If an array is Nothing, the copy's
            ' array stays Nothing, so code reading the clone must allow for that.
            If Not GradientLabels Is Nothing Then
                s.GradientLabels = CType(GradientLabels.Clone(), String())
            End If
            If Not GradientLabelValues Is Nothing Then
                s.GradientLabelValues = CType(GradientLabelValues.Clone, Double())
            End If
            s.LabelMaxLength = LabelMaxLength
            s.LabelMaxHeight = LabelMaxHeight
            Return s
        End Function

        ''' <summary>
        ''' Reads the legend from one sub-field record written by ToDataString. A full record has 26
        ''' sub-fields, taken in the same order they are written.
        ''' </summary>
        Friend Sub LoadFromString(ByVal s As String)
            Dim i As Integer
            Dim TString() As String = {ResourceStrings.GetString(2624)}
            Dim nTry As Integer

            ' The legend splits on SubFieldDelimiter because its whole record sits inside a single
            ' field of the contour record.
            nTry = LineParser.ParseFields(s, Tolerances.SubFieldDelimiter, TString)
            ' One field or none means there is no saved legend. Every persisted member then gets a
            ' default value and the method returns before any positional read.
            If nTry <= 1 Then
                Version = 0
                ShowGradientLegend = 1
                Location = 0
                Width = 50
                ShowFrame = 1

                Line.Parse(ResourceStrings.GetString(50052))
                LineAddEnds.Active = 0
                LineAddEnds.AddToStart = 0
                LineAddEnds.AddToEnd = 0
                ShowTitle = 1
                Title.ParseFromString(ResourceStrings.GetString(531765))
                ' The title alignment is set after the title is parsed, so this value replaces
                ' whatever the parsed text gave for entry 0.
                Title.HortAlign(0) = 1
                TitleLocation = 0
                TitleOrientation = 0
                ShowLabels = 1
                Label.ParseFromString(ResourceStrings.GetString(50052))
                LabelFormat.Deserialize(ResourceStrings.GetString(50052))
                LabelLocation = 0
                LabelType = 0
                LabelNumber = 11
                LabelNumberMin = ""
                LabelNumberMax = ""
                LabelList = ""
                LeftMargin = 10
                RightMargin = 10
                TitleLeftMargin = 5
                TitleRightMargin = 5
                LabelLeftMargin = 5
                LabelRightMargin = 5
                Exit Sub
            End If
            ' Positional read from index 1. The counter i is incremented before each field, so the
            ' 26 assignments below must keep the exact order used in ToDataString.
            i = 0
            i = i + 1
            Version = CInt(ColorConversion.ToDouble2(TString(i)))
            i = i + 1
            ShowGradientLegend = CInt(ColorConversion.ToDouble2(TString(i)))
            i = i + 1
            Location = CInt(ColorConversion.ToDouble2(TString(i)))
            i = i + 1
            Width = CInt(ColorConversion.ToDouble2(TString(i)))
            i = i + 1
            ShowFrame = CInt(ColorConversion.ToDouble2(TString(i)))
            i = i + 1
            Line.Parse(TString(i))
            i = i + 1
            LineAddEnds.Deserialize(TString(i))

            i = i + 1
            ShowTitle = CInt(ColorConversion.ToDouble2(TString(i)))
            i = i + 1
            Title.ParseFromString(TString(i))
            i = i + 1
            TitleLocation = CInt(ColorConversion.ToDouble2(TString(i)))
            i = i + 1
            TitleOrientation = CInt(ColorConversion.ToDouble2(TString(i)))

            i = i + 1
            ShowLabels = CInt(ColorConversion.ToDouble2(TString(i)))
            i = i + 1
            Label.ParseFromString(TString(i))

            i = i + 1
            LabelFormat.Deserialize(TString(i))
            i = i + 1
            LabelLocation = CInt(ColorConversion.ToDouble2(TString(i)))
            i = i + 1
            LabelType = CInt(ColorConversion.ToDouble2(TString(i)))
            i = i + 1
            LabelNumber = CInt(ColorConversion.ToDouble2(TString(i)))
            i = i + 1
            ' These three values are copied as raw text, so an empty field gives an empty string.
            LabelNumberMin = TString(i)
            i = i + 1
            LabelNumberMax = TString(i)
            i = i + 1
            LabelList = TString(i)
            i = i + 1
            LeftMargin = CInt(ColorConversion.ToDouble2(TString(i)))
            i = i + 1
            RightMargin = CInt(ColorConversion.ToDouble2(TString(i)))
            i = i + 1
            TitleLeftMargin = CInt(ColorConversion.ToDouble2(TString(i)))
            i = i + 1
            TitleRightMargin = CInt(ColorConversion.ToDouble2(TString(i)))
            i = i + 1
            LabelLeftMargin = CInt(ColorConversion.ToDouble2(TString(i)))
            i = i + 1
            LabelRightMargin = CInt(ColorConversion.ToDouble2(TString(i)))
        End Sub

        ''' <summary>
        ''' Joins the 26 persisted legend members with SubFieldDelimiter, in the order
        ''' LoadFromString expects. The unpersisted layout members are left out.
        ''' </summary>
        Friend Function ToDataString() As String
            Dim s As String
            Dim Delim As String

            Delim = Tolerances.SubFieldDelimiter
            s = Version.ToString
            s = s & Delim & ShowGradientLegend.ToString
            s = s & Delim & Location.ToString
            s = s & Delim & Width.ToString
            s = s & Delim & ShowFrame.ToString
            s = s & Delim & Line.Serialize
            s = s & Delim & LineAddEnds.Serialize
            s = s & Delim & ShowTitle.ToString
            s = s & Delim & Title.SerializeToString
            s = s & Delim & TitleLocation.ToString
            s = s & Delim & TitleOrientation.ToString
            s = s & Delim & ShowLabels.ToString
            s = s & Delim & Label.SerializeToString
            s = s & Delim & LabelFormat.Serialize
            s = s & Delim & LabelLocation.ToString
            s = s & Delim & LabelType.ToString
            s = s & Delim & LabelNumber.ToString
            s = s & Delim & LabelNumberMin
            s = s & Delim & LabelNumberMax
            s = s & Delim & LabelList
            s = s & Delim & LeftMargin.ToString
            s = s & Delim & RightMargin.ToString
            s = s & Delim & TitleLeftMargin.ToString
            s = s & Delim & TitleRightMargin.ToString
            s = s & Delim & LabelLeftMargin.ToString
            s = s & Delim & LabelRightMargin.ToString
            ToDataString = s
        End Function
    End Structure
    ''' <summary>
    ''' Input for a contour plot: a text value, a parameter block and an array of XYZ data arrays.
    ''' </summary>
    <Serializable()> _
    Public Structure ContourPlotInType
        Implements ICloneable
        Public Version As Integer
        Public InString As String
        Public SPL As ChartStructures.SpInParmsType
        Public XYZData() As ChartStructures.PlotArrayType

        ''' <summary>
        ''' Deep copies the input. SPL goes through its own Clone, and each XYZData element is
        ''' cloned one by one, so the copy shares no element with the original.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim s As New ContourPlotInType
            Dim ix, n As Integer
            s.Version = Version
            s.InString = InString
            s.SPL = CType(SPL.Clone, ChartStructures.SpInParmsType)
            If (Not XYZData Is Nothing) Then
                ' The copy is sized to the same upper bound. For example, an upper bound of 4
                ' gives five elements, indices 0 to 4, each cloned in turn. If XYZData is Nothing,
                ' the copy's array stays Nothing.
                ix = XYZData.GetUpperBound(0)
                ReDim s.XYZData(ix)
                For n = 0 To ix
                    s.XYZData(n) = CType(XYZData(n).Clone(), ChartStructures.PlotArrayType)
                Next
            End If
            Return s
        End Function
    End Structure
    <Serializable()> _
    Partial Public Structure ContourPlotDataType
        Implements ICloneable
        Public Version As Integer
        ''' <summary>
        ''' Margin, LogScale, iGridLine1, iGridLine2 and GroupVars are the only arrays here. Clone
        ''' copies each one only when it is not Nothing.
        ''' </summary>
        Public Margin() As Integer
        Public DataHeight As Integer
        Public DataWidth As Integer
        Public Orientation As Integer
        Public N As Integer
        Public ShowBackgroundFill As Integer
        Public ShowInteriorFill As Integer
        Public ShowBackgroundFrame As Integer
        Public BackgroundFrame As ChartStructures.LineGroupsStructure
        Public BackgroundFrameAddEnds As ChartStructures.LineAddEndsType
        Public BackgroundFill As ChartStructures.FillStructure
        Public BackgroundTransparency As Integer
        Public InteriorTransparency As Integer
        Public InteriorFill As ChartStructures.FillStructure
        Public LogScale() As Integer
        Public iX As Integer
        Public iY As Integer
        Public XMin As Double
        Public XMax As Double
        Public XSlices As Integer
        Public YMin As Double
        Public YMax As Double
        Public YSlices As Integer
        Public ZMin As Double
        Public ZMax As Double
        Public ZSlices As Integer
        ''' <summary>
        ''' ZSliceType holds a ZSliceKind value and, like the other scalar members, is copied
        ''' directly by Clone.
        ''' </summary>
        Public ZSliceType As ZSliceKind
        Public XAxisSet As Integer
        Public YAxisSet As Integer
        Public ZAxisSet As Integer
        Public iGridLine1() As Integer
        Public iGridLine2() As Integer
        Public NumGroups As Integer
        Public NumGroupVars As Integer
        Public MaxGroupVars As Integer
        Public GroupVars() As Integer

        ''' <summary>
        ''' Produces an independent copy of the plot layout. Value members are assigned directly,
        ''' and the nested frame and fill structures use their own Clone. Array.Clone makes a new
        ''' array holding the same Integer values, so changing an element of the copy leaves the
        ''' original untouched.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim s As New ContourPlotDataType
            s.Version = Version
            If Not Margin Is Nothing Then s.Margin = CType(Margin.Clone, Integer())
            s.DataHeight = DataHeight
            s.DataWidth = DataWidth
            s.Orientation = Orientation
            s.N = N
            s.ShowBackgroundFill = ShowBackgroundFill
            s.ShowInteriorFill = ShowInteriorFill
            s.ShowBackgroundFrame = ShowBackgroundFrame

            ' Cloning the frame, its line ends and both fills keeps any arrays inside those
            ' structures from being shared with the source.
            s.BackgroundFrame = CType(BackgroundFrame.Clone, ChartStructures.LineGroupsStructure)
            s.BackgroundFrameAddEnds = CType(BackgroundFrameAddEnds.Clone, ChartStructures.LineAddEndsType)
            s.BackgroundFill = CType(BackgroundFill.Clone, ChartStructures.FillStructure)
            s.BackgroundTransparency = BackgroundTransparency
            s.InteriorTransparency = InteriorTransparency
            s.InteriorFill = CType(InteriorFill.Clone, ChartStructures.FillStructure)
            If Not LogScale Is Nothing Then s.LogScale = CType(LogScale.Clone, Integer())
            s.iX = iX
            s.iY = iY
            s.XMin = XMin
            s.XMax = XMax
            s.XSlices = XSlices
            s.YMin = YMin
            s.YMax = YMax
            s.YSlices = YSlices
            s.ZMin = ZMin
            s.ZMax = ZMax
            s.ZSlices = ZSlices
            s.ZSliceType = ZSliceType
            s.XAxisSet = XAxisSet
            s.YAxisSet = YAxisSet
            s.ZAxisSet = ZAxisSet
            If Not iGridLine1 Is Nothing Then s.iGridLine1 = CType(iGridLine1.Clone, Integer())
            If Not iGridLine2 Is Nothing Then s.iGridLine2 = CType(iGridLine2.Clone, Integer())
            s.NumGroups = NumGroups
            s.NumGroupVars = NumGroupVars
            s.MaxGroupVars = MaxGroupVars
            ' GroupVars is copied as a whole array, whatever its length. NumGroupVars and
            ' MaxGroupVars are copied separately and are not checked against its length.
            If Not GroupVars Is Nothing Then s.GroupVars = CType(GroupVars.Clone, Integer())
            Return s
        End Function
    End Structure
End Module
End Namespace
