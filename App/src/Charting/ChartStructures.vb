' Serializable value types that describe parts of a chart: active lines, axis parameters, bars,
' extra lines, plot symbols, line styles and line-plot points. The larger structures move through
' a round trip of delimited text. ParseFromString splits the text with LineParser.ParseFields,
' using a delimiter from Tolerances, and reads the fields from index 1 upward. Serialize joins the
' same fields in the same order. Adding, removing or reordering a field therefore means changing
' both methods together. Clone makes a copy that does not share nested structures with the
' original: it calls Clone on each nested structure, while the smaller types use a structure copy
' or MemberwiseClone.
Namespace Charting
Partial Module ChartStructures

#Region " Type Declarations "

    <Serializable()> _
    Public Structure ActiveLineStructure : Implements ICloneable
        ''' <summary>
        ''' Written as the first serialized field and read back from it. Initialize sets
        ''' Line.Version but leaves this field unchanged.
        ''' </summary>
        Dim Version As Integer
        Dim Active As Integer
        Dim Line As LineGroupsStructure
        Dim LineAddEnds As LineAddEndsType
        Dim X1 As String
        Dim X2 As String
        Dim Y1 As String
        Dim Y2 As String
        ''' <summary>
        ''' Plain fields and strings are assigned directly. Line and LineAddEnds go through their
        ''' own Clone so the copy does not share their nested contents.
        ''' </summary>
        Friend Function Clone() As Object Implements System.ICloneable.Clone
            Dim V1 As New ActiveLineStructure

            V1.Version = Me.Version
            V1.Active = Me.Active
            V1.Line = CType(Me.Line.Clone(), LineGroupsStructure)
            V1.LineAddEnds = CType(Me.LineAddEnds.Clone(), LineAddEndsType)
            V1.X1 = Me.X1
            V1.X2 = Me.X2
            V1.Y1 = Me.Y1
            V1.Y2 = Me.Y2
            Clone = V1
        End Function
        ''' <summary>
        ''' Reads the eight fields that Serialize writes, from result(1) through result(8), so index
        ''' 0 is never used as a field. If ParseFields reports seven or fewer fields, every member
        ''' is reset instead of partly filled.
        ''' </summary>
        Friend Sub ParseFromString(ByVal D As String)

            Dim result() As String
            Dim RCount As Integer
            Dim i As Integer

            ' Seeds a one-element array, so result is not Nothing when ParseFields receives it.
            ReDim result(0)
            result(0) = "ZZZ"

            RCount = LineParser.ParseFields(D, Tolerances.ActiveLineDelimiter, result)

            ' More than 7 means at least 8 fields, matching the eight that Serialize writes. A
            ' string from an older or truncated save with, say, 6 fields falls into this reset
            ' branch as a whole.
            If RCount <= 7 Then
                Version = 0
                Active = 0
                ' The nested line group is handed the same "ZZZ" text that seeds the array, rather
                ' than being cleared field by field.
                Line.Parse("ZZZ")
                X1 = ""
                X2 = ""
                Y1 = ""
                Y2 = ""
                ' Only LineAddEnds.Active is cleared here. Its other members keep whatever they
                ' held before the call.
                LineAddEnds.Active = 0
            Else
                ' The counter starts at 0 and is raised before each read, so the first value comes
                ' from result(1).
                i = 0

                i += 1
                ' CType to Integer rounds any fraction to the nearest integer, with halves going
                ' to the even one: "2.5" gives 2 and "3.5" gives 4.
                Version = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1
                Active = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1

                Line.Parse(result(i))
                i += 1
                LineAddEnds.Deserialize(result(i))
                i += 1
                X1 = result(i)
                i += 1
                X2 = result(i)
                i += 1
                Y1 = result(i)
                i += 1
                Y2 = result(i)

            End If
        End Sub

        ''' <summary>
        ''' Writes Version, Active, the line group, the add-ends and the four end points in the
        ''' order ParseFromString reads them. SerializeToString and assignOutputString give the same
        ''' string.
        ''' </summary>
        Friend Function Serialize() As String
            Dim d As String = Tolerances.ActiveLineDelimiter
            ' Each nested structure's own serialization fills a single field between delimiters,
            ' in the position ParseFromString reads it from.
            Return Version.ToString & d & Active.ToString & d & Line.Serialize() & d & LineAddEnds.Serialize() & d & X1 & d & X2 & d & Y1 & d & Y2
        End Function

        Friend Function SerializeToString() As String
            Return Serialize()
        End Function

        Friend Function assignOutputString() As String
            Return Serialize()
        End Function
        ''' <summary>
        ''' Sets up the active line and its line group for drawing. The NumGroups parameter is
        ''' passed on to Group(0).Initialize. It is separate from Line.NumGroups, which
        ''' displayThickType decides.
        ''' </summary>
        Friend Sub Initialize(ByVal Active As Integer, ByVal displayThickType As Integer, ByVal DisplayOrientation As Integer, ByVal NumGroups As Integer, ByVal Width As Integer, ByVal Level1 As Integer, ByVal Level2 As Integer, ByVal Color As System.Drawing.Color, ByVal D1 As String, ByVal D2 As String, _
                         ByVal D3 As String, ByVal D4 As String)
            Dim G As Integer

            Line.Version = 0

            ' The add-ends are reset through their own Initialize, with 0, before any other field
            ' is set.
            LineAddEnds.Initialize(0)

            Me.Active = Active
            X1 = D1
            X2 = D2
            Y1 = D3
            Y2 = D4

            Line.Grp = 0
            Line.DisplayOrientation = DisplayOrientation

            ' Only 100 and 1 are handled. Any other displayThickType leaves Line.NumGroups at the
            ' value it already had, and the ReDim below then sizes the array from that value.
            Select Case displayThickType
                Case 100 : Line.NumGroups = 100
                Case 1 : Line.NumGroups = 0
            End Select

            ' ReDim without Preserve discards any existing groups and makes NumGroups + 1
            ' elements, indexed 0 to NumGroups. For displayThickType 100 that is 101 groups; for 1
            ' it is a single group.
            ReDim Line.Group(Line.NumGroups)

            ' Only group 0 receives the width, levels and color. The other groups take their look
            ' from it.
            Line.Group(0).Initialize(NumGroups, Width, Level1, Level2, Color)

            ' Groups 1 to NumGroups get their own clones of group 0's fill and style and a copy of
            ' its transparency. Any other members of those groups keep the defaults left by the
            ' ReDim.
            If Line.NumGroups > 0 Then
                For G = 1 To Line.NumGroups
                    Line.Group(G).Fill = CType(Line.Group(0).Fill.Clone(), FillStructure)
                    Line.Group(G).Style = CType(Line.Group(0).Style.Clone(), LineStyleStructure)
                    Line.Group(G).Transparency = Line.Group(0).Transparency
                Next G
            End If

        End Sub
    End Structure
    ''' <summary>
    ''' Parameters of one chart axis. Thirty-one of its fields travel through Serialize and
    ''' ParseFromString. The rest are carried only in memory and by Clone.
    ''' </summary>
    <Serializable()> _
    Public Structure AxisParmsType : Implements ICloneable
        Dim Version As Integer
        Dim Active As Integer
        Dim Begin As Integer
        Dim Color As Integer
        Dim CrossesAxis As String
        Dim DataBar As Bar0Type
        Dim DataTick As DataTickmarkStructure
        Dim DataTickLength As Integer
        Dim EndPt As Integer

        Dim GridMajor As GridParmsType
        Dim GridMinor As GridParmsType
        ''' <summary>
        ''' Intercept, IsProbPlot, LogBaseIdOpposite, ProbDistribution, ProbLogGamma, ScaleOpposite,
        ''' Slope and TickInfo are neither written nor read. After a round trip they keep whatever
        ''' values the receiving instance already had.
        ''' </summary>
        Dim Intercept As Double
        Dim IsProbPlot As Integer

        Dim Label As TextLineStructure
        Dim Level1 As Integer
        Dim Level2 As Integer
        Dim Line As LineGroupsStructure
        Dim LineAddEnds As LineAddEndsType
        Dim LogBaseId As Integer
        Dim LogBaseIdOpposite As Integer
        Dim LogFormat As Integer
        Dim LogScaleActive As Integer
        Dim Maximum As Double
        Dim Minimum As Double
        Dim PositionLabel As Integer

        Dim ProbScale As Integer
        Dim ProbDistribution As Integer
        Dim ProbShape As Double
        Dim ProbLogGamma As Double

        Dim Ref As RefStructure

        Dim RotationLabel As Integer
        Dim Scale As Integer

        Dim ScaleOpposite As Integer
        Dim Slope As Double
        Dim TickInfo As TickInfoStructure
        Dim TickMajor As TickmarkStructure
        Dim TickMinor As TickmarkStructure
        Dim WhichAxis As Integer
        Dim Width As Integer

        ''' <summary>
        ''' The A-prefixed coordinates, ADirection, Orientation and DisplayIndexes are also absent
        ''' from the serialized text. Clone does copy them.
        ''' </summary>
        Dim AX0 As Integer
        Dim AX1 As Integer
        Dim AY0 As Integer
        Dim AY1 As Integer
        Dim ADirection As Integer
        Dim Orientation As Integer
        Dim DisplayIndexes As Boolean

        ''' <summary>
        ''' Copies every field, including those that Serialize skips. Nested structures are cloned
        ''' so the copy shares none of them with the original.
        ''' </summary>
        Friend Function Clone() As Object Implements System.ICloneable.Clone
            Dim V1 As New AxisParmsType

            V1.Version = Me.Version
            V1.Active = Me.Active
            V1.Begin = Me.Begin
            V1.Color = Me.Color
            V1.CrossesAxis = Me.CrossesAxis
            V1.DataBar = CType(Me.DataBar.Clone(), Bar0Type)
            V1.DataTick = CType(Me.DataTick.Clone(), DataTickmarkStructure)
            V1.DataTickLength = Me.DataTickLength
            V1.EndPt = Me.EndPt

            V1.GridMajor = CType(Me.GridMajor.Clone(), GridParmsType)
            V1.GridMinor = CType(Me.GridMinor.Clone(), GridParmsType)
            V1.Intercept = Me.Intercept

            V1.IsProbPlot = Me.IsProbPlot

            V1.Label = CType(Me.Label.Clone(), TextLineStructure)
            V1.Level1 = Me.Level1
            V1.Level2 = Me.Level2
            V1.Line = CType(Me.Line.Clone(), LineGroupsStructure)
            V1.LineAddEnds = CType(Me.LineAddEnds.Clone(), LineAddEndsType)
            V1.LogBaseId = Me.LogBaseId
            V1.LogBaseIdOpposite = Me.LogBaseIdOpposite
            V1.LogFormat = Me.LogFormat
            V1.LogScaleActive = Me.LogScaleActive
            V1.Maximum = Me.Maximum
            V1.Minimum = Me.Minimum
            V1.PositionLabel = Me.PositionLabel

            V1.ProbScale = Me.ProbScale
            V1.ProbDistribution = Me.ProbDistribution
            V1.ProbShape = Me.ProbShape
            V1.ProbLogGamma = Me.ProbLogGamma

            V1.Ref = CType(Me.Ref.Clone(), RefStructure)
            V1.RotationLabel = Me.RotationLabel
            V1.Scale = Me.Scale

            V1.ScaleOpposite = Me.ScaleOpposite

            V1.Slope = Me.Slope
            V1.TickInfo = CType(Me.TickInfo.Clone(), TickInfoStructure)
            V1.TickMajor = CType(Me.TickMajor.Clone(), TickmarkStructure)
            V1.TickMinor = CType(Me.TickMinor.Clone(), TickmarkStructure)
            V1.WhichAxis = Me.WhichAxis
            V1.Width = Me.Width

            V1.AX0 = Me.AX0
            V1.AX1 = Me.AX1
            V1.AY0 = Me.AY0
            V1.AY1 = Me.AY1
            V1.ADirection = Me.ADirection
            V1.Orientation = Me.Orientation
            V1.DisplayIndexes = Me.DisplayIndexes

            Clone = V1

        End Function
        ''' <summary>
        ''' Reads the 31 fields from result(1) through result(31), in the order Serialize writes
        ''' them.
        ''' </summary>
        Friend Sub ParseFromString(ByVal D As String)

            Dim result() As String
            Dim RCount As Integer
            Dim i As Integer

            ReDim result(0)
            result(0) = "ZZZ"

            RCount = LineParser.ParseFields(D, Tolerances.AxisParmsDelimiter, result)

            ' More than 30 fields are needed before anything is read. Otherwise the listed members
            ' are reset together, so the axis is never left half parsed.
            If RCount <= 30 Then
                Version = 0
                Active = 0
                Begin = 0
                Color = 0
                CrossesAxis = ""
                DataBar.ParseFromString("ZZZ")
                DataTick.ParseText("ZZZ")
                DataTickLength = 0
                EndPt = 0
                GridMajor.Parse("ZZZ")
                GridMinor.Parse("ZZZ")
                Label.ParseFromString("ZZZ")
                Level1 = 0
                Level2 = 0
                Line.Parse("ZZZ")
                ' In the reset branch the add-ends come back active, with nothing added at either
                ' end. This differs from ActiveLineStructure, whose reset clears Active.
                LineAddEnds.Active = 1
                LineAddEnds.AddToStart = 0
                LineAddEnds.AddToEnd = 0
                ' LogBaseId resets to 8 and Scale to 1, not 0. The unserialized fields,
                ' ProbDistribution and TickInfo are not touched here.
                LogBaseId = 8
                LogFormat = 0
                LogScaleActive = 0
                Maximum = 0
                Minimum = 0
                PositionLabel = 0
                ProbScale = 0
                ProbShape = 0
                Ref.ParseSettings("ZZZ")
                RotationLabel = 0
                Scale = 1
                TickMajor.ParseTickmark("ZZZ")
                TickMinor.ParseTickmark("ZZZ")
                WhichAxis = 0
                Width = 0
            Else
                i = 0

                i += 1
                Version = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1
                Active = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1
                Begin = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1
                Color = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1
                CrossesAxis = result(i)
                i += 1
                DataBar.ParseFromString(result(i))
                i += 1
                DataTick.ParseText(result(i))
                i += 1
                DataTickLength = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1
                EndPt = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1
                GridMajor.Parse(result(i))
                i += 1
                GridMinor.Parse(result(i))
                i += 1
                Label.ParseFromString(result(i))
                i += 1
                Level1 = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1
                Level2 = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1
                Line.Parse(result(i))
                i += 1
                LineAddEnds.Deserialize(result(i))
                i += 1
                LogBaseId = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1
                LogFormat = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1
                LogScaleActive = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1
                ' Maximum, Minimum and ProbShape are kept as Double, so their fractions survive.
                ' The integer fields are rounded by CType.
                Maximum = CType(ColorConversion.ToDouble2(result(i)), Double)
                i += 1
                Minimum = CType(ColorConversion.ToDouble2(result(i)), Double)
                i += 1
                PositionLabel = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1
                ProbScale = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1
                ProbShape = CType(ColorConversion.ToDouble2(result(i)), Double)
                i += 1
                Ref.ParseSettings(result(i))
                i += 1
                RotationLabel = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1
                Scale = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1
                TickMajor.ParseTickmark(result(i))
                i += 1
                TickMinor.ParseTickmark(result(i))
                i += 1
                WhichAxis = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1
                Width = CType(ColorConversion.ToDouble2(result(i)), Integer)
            End If
        End Sub
        ''' <summary>
        ''' Builds the text by appending one delimiter and one field at a time, in the same order
        ''' ParseFromString consumes it. Label, Ref and the tick marks use their SerializeToString,
        ''' ToSettingsString and SerializeTickmark counterparts, matching the ParseFromString,
        ''' ParseSettings and ParseTickmark calls on the read side.
        ''' </summary>
        Friend Function Serialize() As String
            Dim D As String

            D = Tolerances.AxisParmsDelimiter
            Serialize = Version.ToString
            Serialize = Serialize + D + Active.ToString
            Serialize = Serialize + D + Begin.ToString
            Serialize = Serialize + D + Color.ToString
            Serialize = Serialize + D + CrossesAxis
            Serialize = Serialize + D + DataBar.Serialize
            Serialize = Serialize + D + DataTick.Serialize
            Serialize = Serialize + D + DataTickLength.ToString
            Serialize = Serialize + D + EndPt.ToString
            Serialize = Serialize + D + GridMajor.Serialize
            Serialize = Serialize + D + GridMinor.Serialize
            Serialize = Serialize + D + Label.SerializeToString
            Serialize = Serialize + D + Level1.ToString
            Serialize = Serialize + D + Level2.ToString
            Serialize = Serialize + D + Line.Serialize
            Serialize = Serialize + D + LineAddEnds.Serialize
            Serialize = Serialize + D + LogBaseId.ToString
            Serialize = Serialize + D + LogFormat.ToString
            Serialize = Serialize + D + LogScaleActive.ToString
            ' Double.ToString with no arguments formats with the current culture, so the decimal
            ' separator in the text follows the machine's settings.
            Serialize = Serialize + D + Maximum.ToString
            Serialize = Serialize + D + Minimum.ToString
            Serialize = Serialize + D + PositionLabel.ToString
            Serialize = Serialize + D + ProbScale.ToString
            Serialize = Serialize + D + ProbShape.ToString
            Serialize = Serialize + D + Ref.ToSettingsString
            Serialize = Serialize + D + RotationLabel.ToString
            Serialize = Serialize + D + Scale.ToString
            Serialize = Serialize + D + TickMajor.SerializeTickmark
            Serialize = Serialize + D + TickMinor.SerializeTickmark
            Serialize = Serialize + D + WhichAxis.ToString
            Serialize = Serialize + D + Width.ToString
        End Function
    End Structure
    ''' <summary>
    ''' Bar settings: width, two border colors, two fills, position and symbols. They round-trip
    ''' through ten delimited fields.
    ''' </summary>
    <Serializable()> _
    Public Structure Bar0Type : Implements ICloneable

        Dim Version As Integer
        Dim Active As Integer
        Dim BarWidth As BarWidthType
        Dim BorderColor As Integer
        Dim BorderColor1 As Integer
        Dim Fill As FillStructure
        Dim Fill1 As FillStructure
        Dim Position As Integer
        Dim Sym As SymType
        Dim Symbol As SymbolStructure

        ''' <summary>
        ''' Each nested member, from BarWidth through Symbol, is cloned. Only the integers are
        ''' assigned directly.
        ''' </summary>
        Friend Function Clone() As Object Implements System.ICloneable.Clone
            Dim V1 As New Bar0Type
            V1.Version = Me.Version
            V1.Active = Me.Active
            V1.BarWidth = CType(Me.BarWidth.Clone(), BarWidthType)
            V1.BorderColor = Me.BorderColor
            V1.BorderColor1 = Me.BorderColor1
            V1.Fill = CType(Me.Fill.Clone(), FillStructure)
            V1.Fill1 = CType(Me.Fill1.Clone(), FillStructure)
            V1.Position = Me.Position
            V1.Sym = CType(Me.Sym.Clone(), SymType)
            V1.Symbol = CType(Me.Symbol.Clone(), SymbolStructure)
            Return V1
        End Function
        ''' <summary>
        ''' Reads ten fields from result(1) through result(10), in the order Serialize writes them.
        ''' </summary>
        Friend Sub ParseFromString(ByVal D As String)

            Dim result() As String
            Dim RCount As Integer
            Dim i As Integer

            ReDim result(0)
            result(0) = "ZZZ"

            RCount = LineParser.ParseFields(D, Tolerances.Bar0Delimiter, result)

            ' A count of 9 or less resets every member, with nested members parsing "ZZZ".
            If RCount <= 9 Then
                Version = 0
                Active = 0
                BarWidth.ParseFields("ZZZ")
                BorderColor = 0
                BorderColor1 = 0
                Fill.ParseText("ZZZ")
                Fill1.ParseText("ZZZ")
                Position = 0
                Sym.Deserialize("ZZZ")
                Symbol.ParseFromString("ZZZ")
            Else
                ' The counter is raised before each read, so the index points to the field being
                ' read, and the first field is result(1).
                i = 0

                i += 1
                Version = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1
                Active = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1
                BarWidth.ParseFields(result(i))
                i += 1
                BorderColor = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1
                BorderColor1 = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1
                Fill.ParseText(result(i))
                i += 1
                Fill1.ParseText(result(i))
                i += 1
                Position = CType(ColorConversion.ToDouble2(result(i)), Integer)
                i += 1
                Sym.Deserialize(result(i))
                i += 1
                Symbol.ParseFromString(result(i))
            End If
        End Sub
        ''' <summary>
        ''' Writes the same ten fields in the order ParseFromString reads them, with each nested
        ''' member's own serialization as one field.
        ''' </summary>
        Friend Function Serialize() As String
            Dim D As String

            D = Tolerances.Bar0Delimiter
            Serialize = Version.ToString
            Serialize = Serialize + D + Active.ToString
            Serialize = Serialize + D + BarWidth.Serialize
            Serialize = Serialize + D + BorderColor.ToString
            Serialize = Serialize + D + BorderColor1.ToString
            Serialize = Serialize + D + Fill.Serialize
            Serialize = Serialize + D + Fill1.Serialize
            Serialize = Serialize + D + Position.ToString
            Serialize = Serialize + D + Sym.Serialize
            Serialize = Serialize + D + Symbol.SerializeToString
        End Function
    End Structure
    <Serializable()> _
    Partial Public Structure BarType : Implements ICloneable

        Dim Version As Integer
        Dim Active As Integer
        Dim BorderColor As Integer
        Dim BorderColorTransparency As Integer
        Dim BorderType As Integer
        Dim BorderWidth As Integer
        ''' <summary>
        ''' BasedOn and its three aliases do not set Grp, so it keeps its earlier value.
        ''' </summary>
        Dim Grp As Integer
        Dim Fill As FillStructure
        Dim FillTransparency As Integer
        Dim FillType As Integer
        Dim Width As Integer

        ''' <summary>
        ''' Version 0 with the nine values in field order. Init, Initialize and Reset are the same
        ''' setting.
        ''' </summary>
        Friend Sub BasedOn(ByVal _Active As Integer, ByVal _BorderColor As Integer, ByVal _BorderColorTransparency As Integer, ByVal _BorderType As Integer, ByVal _BorderWidth As Integer, ByVal _Fill As FillStructure, ByVal _FillTransparency As Integer, ByVal _FillType As Integer, ByVal _Width As Integer)
            Version = 0
            Active = _Active
            BorderColor = _BorderColor
            BorderColorTransparency = _BorderColorTransparency
            BorderType = _BorderType
            BorderWidth = _BorderWidth
            ' The fill goes through its Clone rather than a plain assignment, so this bar does not
            ' share the caller's fill contents.
            Fill = DirectCast(_Fill.Clone(), FillStructure)
            FillTransparency = _FillTransparency
            FillType = _FillType
            Width = _Width
        End Sub

        Friend Sub Init(ByVal _Active As Integer, ByVal _BorderColor As Integer, ByVal _BorderColorTransparency As Integer, ByVal _BorderType As Integer, ByVal _BorderWidth As Integer, ByVal _Fill As FillStructure, ByVal _FillTransparency As Integer, ByVal _FillType As Integer, ByVal _Width As Integer)
            BasedOn(_Active, _BorderColor, _BorderColorTransparency, _BorderType, _BorderWidth, _Fill, _FillTransparency, _FillType, _Width)
        End Sub

        Friend Sub Initialize(ByVal _Active As Integer, ByVal _BorderColor As Integer, ByVal _BorderColorTransparency As Integer, ByVal _BorderType As Integer, ByVal _BorderWidth As Integer, ByVal _Fill As FillStructure, ByVal _FillTransparency As Integer, ByVal _FillType As Integer, ByVal _Width As Integer)
            BasedOn(_Active, _BorderColor, _BorderColorTransparency, _BorderType, _BorderWidth, _Fill, _FillTransparency, _FillType, _Width)
        End Sub

        Friend Sub Reset(ByVal _Active As Integer, ByVal _BorderColor As Integer, ByVal _BorderColorTransparency As Integer, ByVal _BorderType As Integer, ByVal _BorderWidth As Integer, ByVal _Fill As FillStructure, ByVal _FillTransparency As Integer, ByVal _FillType As Integer, ByVal _Width As Integer)
            BasedOn(_Active, _BorderColor, _BorderColorTransparency, _BorderType, _BorderWidth, _Fill, _FillTransparency, _FillType, _Width)
        End Sub
    End Structure

#End Region


    ''' <summary>
    ''' An extra reference line of a chart: whether it is drawn, its direction, its value and its
    ''' line format.
    ''' </summary>
    <Serializable()> _
    Public Structure ExtraLineStructure
        Implements ICloneable
        Public Active As Integer
        Public LineDirection As Integer
        Public Value As Double
        Public Line As LineStructure

        ''' <summary>
        ''' Assigning Me copies every field of the structure. Only Line is then replaced by its own
        ''' clone, because it is the one nested structure.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As ExtraLineStructure = Me
            Copy.Line = DirectCast(Line.Clone(), LineStructure)
            Return Copy
        End Function
    End Structure

    ''' <summary>
    ''' The shape of a plot symbol: its shape code or, for a text symbol, its font, text and
    ''' character set.
    ''' </summary>
    <Serializable()> _
    Public Structure ShapeStructure
        Implements ICloneable
        Public Value As Integer
        Public FontName As String
        Public Text As String
        Public ShapeType As Integer
        Public CharacterSet As Integer
        Public CodePage As Integer
        Public Alphabet As Integer

        Friend Function Clone() As Object Implements ICloneable.Clone
            ' Values and immutable strings only, so the memberwise copy is complete.
            Return DirectCast(MemberwiseClone(), ShapeStructure)
        End Function
    End Structure

    ''' <summary>
    ''' An extra symbol placed at a data location; it is drawn when both Active and Valid are set.
    ''' </summary>
    <Serializable()> _
    Public Structure SymbolRefStructure
        Implements ICloneable
        Public Active As Integer
        Public Valid As Integer
        Public LocationX As String
        Public LocationY As String

        ''' <summary>
        ''' All four fields are integers or strings, so a memberwise copy carries everything.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Return DirectCast(MemberwiseClone(), SymbolRefStructure)
        End Function
    End Structure

    ''' <summary>
    ''' The label of a reference value and whether its label, font and layout are custom.
    ''' </summary>
    <Serializable()> _
    Public Structure RefValCustomGroupStructure
        Implements ICloneable
        Public CustomLabel As BRAVATRO.Enums._YesNo
        Public CustomFont As BRAVATRO.Enums._YesNo
        Public CustomLayout As BRAVATRO.Enums._YesNo
        Public RefValTxt As TextLineStructure

        ''' <summary>
        ''' The yes/no flags are copied by the structure assignment. The text line is cloned
        ''' separately so the copy does not share it.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As RefValCustomGroupStructure = Me
            Copy.RefValTxt = DirectCast(RefValTxt.Clone(), TextLineStructure)
            Return Copy
        End Function
    End Structure

    ''' <summary>
    ''' How a line is drawn: its arrows at both ends, its dash pattern and its width.
    ''' </summary>
    <Serializable()> _
    Public Structure LineStyleStructure
        Implements ICloneable
        Public BeginArrow As Integer
        Public EndArrow As Integer
        Public Pattern As PatternStructure
        Public Width As Integer

        ''' <summary>
        ''' The arrow and width values come across with the structure copy. The pattern is cloned on
        ''' its own.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As LineStyleStructure = Me
            Copy.Pattern = DirectCast(Pattern.Clone(), PatternStructure)
            Return Copy
        End Function
    End Structure

    ''' <summary>
    ''' One point of a line plot: its coordinates, its lower and upper limits, its censor code and
    ''' label, and which of them fall inside the plot.
    ''' </summary>
    <Serializable()> _
    Public Structure LinePlotPointType
        Implements ICloneable
        Public X As Double
        Public Y As Double
        Public Lower As Double
        Public Upper As Double
        Public Censor As Double
        Public Text As String
        Public XYInBounds As Boolean
        Public LowerInBounds As Boolean
        Public UpperInBounds As Boolean

        ''' <summary>
        ''' Every field is a Double, Boolean or String, so a memberwise copy carries everything.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Return DirectCast(MemberwiseClone(), LinePlotPointType)
        End Function
    End Structure

End Module
End Namespace
