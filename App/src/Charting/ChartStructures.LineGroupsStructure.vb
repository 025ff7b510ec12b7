' Holds chart line-style records as value types that can be deep-copied, written out as delimited
' text and read back. LineGroupsStructure keeps a base line in Group(0) and, in group mode, one
' extra line per group. LineType and Line1Type each embed one of these groups: their Serialize
' writes the group's own text as a single field, and their Parse hands that field back to
' LineGroupsStructure.Parse. Every Parse reads fields by fixed position from index 1 and resets to
' defaults when too few fields arrive. MetaType's per-axis arrays must be sized by Initialize
' before its Parse writes into them.
Imports BRAVATRO

Namespace Charting
Partial Module ChartStructures
    Partial Structure LineGroupsStructure
        Implements ICloneable

        ''' <summary>
        ''' Scalars are copied directly, but Group is rebuilt entry by entry through each
        ''' LineStructure's Clone, so editing the copy's lines leaves this instance untouched. A
        ''' Group that is Nothing stays Nothing in the copy.
        ''' </summary>
        Function Clone() As Object Implements ICloneable.Clone
            Dim x As New LineGroupsStructure

            x.Version = Version
            x.Active = Active


            x.NumGroups = NumGroups
            x.Grp = Grp

            x.FormatSource = FormatSource

            Dim u, i As Integer

            If Me.Group IsNot Nothing Then
                ' GetUpperBound gives the last index, so ReDim x.Group(u) yields the same count: a
                ' Group indexed 0 to 3 gives u = 3 and four cloned entries.
                u = Me.Group.GetUpperBound(0)
                ReDim x.Group(u)
                For i = 0 To u
                    x.Group(i) = CType(Me.Group(i).Clone, LineStructure)
                Next i
            End If
            x.DisplayOrientation = DisplayOrientation

            Clone = x
        End Function

        ''' <summary>
        ''' Resets the group to a base line built from the arguments. In group mode it also adds one
        ''' line per group, copied from the shared Tolerances.GroupChangeLines template. Version and
        ''' Grp are cleared and Active is left as it was.
        ''' </summary>
        Friend Sub InitGroups(ByVal type As Enums._ObjectNumType, ByVal _FormatSource As Enums._ObjectFormatSource, ByVal _DisplayOrientation As Integer, ByVal eType As Integer, ByVal eDArray As Integer, ByVal eLinearPattern As Integer, ByVal Thickness As Integer, ByVal color As Color)
            ' Default Data

            Version = 0
            Me.Grp = 0

            Me.DisplayOrientation = _DisplayOrientation

            Me.FormatSource = _FormatSource

            ' NumGroups is the upper index of Group, not its length. A type other than Group or
            ' One matches no case, so NumGroups keeps its previous value and sizes the array
            ' below.
            Select Case type
                Case Enums._ObjectNumType.Group
                    Me.NumGroups = Tolerances.GroupTypeCount
                Case Enums._ObjectNumType.One

                    Me.NumGroups = 0
            End Select
            ' ReDim drops any earlier entries. For example, if GroupTypeCount were 4, Group gets
            ' entries 0 to 4 and the loop fills 1 to 4; with One only entry 0 exists and the loop
            ' does not run.
            ReDim Me.Group(Me.NumGroups)

            ' Only Group(0) takes the caller's type, dash array, pattern, thickness and color; the
            ' other entries come from the template.
            Me.Group(0).Initialize(eType, eDArray, eLinearPattern, Thickness, color)

            Dim i As Integer


            ' One New LineStructure is kept ready for any template entry whose Clone returns
            ' Nothing.
            Dim dummy As New LineStructure
            Dim x2 As Object
            For i = 1 To Me.NumGroups
                ' Entry i of the template feeds group i, so Tolerances.GroupChangeLines.Lines must
                ' reach index NumGroups. Cloning keeps the shared template from being changed
                ' through this group.
                x2 = Tolerances.GroupChangeLines.Lines(i).Clone
                If x2 Is Nothing Then
                    Me.Group(i) = dummy
                Else
                    Me.Group(i) = CType(x2, LineStructure)
                End If
            Next i
        End Sub

        ''' <summary>
        ''' Same sizing and layout as InitGroups, but the base line goes through
        ''' InitializeFromSource and the per-group lines are cloned from Tolerances.GroupMarkers
        ''' instead.
        ''' </summary>
        Friend Sub InitGroupsFromSource(ByVal type As Enums._ObjectNumType, ByVal _FormatSource As Enums._ObjectFormatSource, ByVal _DisplayOrientation As Integer, ByVal eType As Integer, ByVal eDArray As Integer, ByVal eLinearPattern As Integer, ByVal Thickness As Integer, ByVal color As Color)
            ' Default Data

            Version = 0
            Me.Grp = 0

            Me.DisplayOrientation = _DisplayOrientation

            Me.FormatSource = _FormatSource

            Select Case type
                Case Enums._ObjectNumType.Group
                    Me.NumGroups = Tolerances.GroupTypeCount
                Case Enums._ObjectNumType.One

                    Me.NumGroups = 0
            End Select
            ReDim Me.Group(Me.NumGroups)

            Me.Group(0).InitializeFromSource(eType, eDArray, eLinearPattern, Thickness, color)

            Dim i As Integer


            Dim dummy As New LineStructure
            Dim x2 As Object
            For i = 1 To Me.NumGroups
                ' Group i is taken from entry i of Tolerances.GroupMarkers.Lines, so that list
                ' must reach index NumGroups.
                x2 = Tolerances.GroupMarkers.Lines(i).Clone
                If x2 Is Nothing Then
                    Me.Group(i) = dummy
                Else
                    Me.Group(i) = CType(x2, LineStructure)
                End If
            Next i
        End Sub

        ''' <summary>
        ''' The eight-argument setting under the names its callers use: Initialize, Init, Reset,
        ''' Defaults and SetValues are InitGroups.
        ''' </summary>
        Friend Sub Initialize(ByVal type As Enums._ObjectNumType, ByVal _FormatSource As Enums._ObjectFormatSource, ByVal _DisplayOrientation As Integer, ByVal eType As Integer, ByVal eDArray As Integer, ByVal eLinearPattern As Integer, ByVal Thickness As Integer, ByVal color As Color)
            InitGroups(type, _FormatSource, _DisplayOrientation, eType, eDArray, eLinearPattern, Thickness, color)
        End Sub

        Friend Sub Init(ByVal type As Enums._ObjectNumType, ByVal _FormatSource As Enums._ObjectFormatSource, ByVal _DisplayOrientation As Integer, ByVal eType As Integer, ByVal eDArray As Integer, ByVal eLinearPattern As Integer, ByVal Thickness As Integer, ByVal color As Color)
            InitGroups(type, _FormatSource, _DisplayOrientation, eType, eDArray, eLinearPattern, Thickness, color)
        End Sub

        Friend Sub Reset(ByVal type As Enums._ObjectNumType, ByVal _FormatSource As Enums._ObjectFormatSource, ByVal _DisplayOrientation As Integer, ByVal eType As Integer, ByVal eDArray As Integer, ByVal eLinearPattern As Integer, ByVal Thickness As Integer, ByVal color As Color)
            InitGroups(type, _FormatSource, _DisplayOrientation, eType, eDArray, eLinearPattern, Thickness, color)
        End Sub

        Friend Sub Defaults(ByVal type As Enums._ObjectNumType, ByVal _FormatSource As Enums._ObjectFormatSource, ByVal _DisplayOrientation As Integer, ByVal eType As Integer, ByVal eDArray As Integer, ByVal eLinearPattern As Integer, ByVal Thickness As Integer, ByVal color As Color)
            InitGroups(type, _FormatSource, _DisplayOrientation, eType, eDArray, eLinearPattern, Thickness, color)
        End Sub

        Friend Sub SetValues(ByVal type As Enums._ObjectNumType, ByVal _FormatSource As Enums._ObjectFormatSource, ByVal _DisplayOrientation As Integer, ByVal eType As Integer, ByVal eDArray As Integer, ByVal eLinearPattern As Integer, ByVal Thickness As Integer, ByVal color As Color)
            InitGroups(type, _FormatSource, _DisplayOrientation, eType, eDArray, eLinearPattern, Thickness, color)
        End Sub

        ''' <summary>
        ''' A line group drawn in one direction with one width and color: InitGroups with the
        ''' direction as the display orientation, line type 0, no dash array and the plain pattern,
        ''' the format taken from the single base line. The other names below are the same setting.
        ''' </summary>
        Friend Sub InitGroups(ByVal type As Enums._ObjectNumType, ByVal direction As Enums._LineDirection, ByVal Thickness As Integer, ByVal color As Color)
            ' direction is passed as the Integer orientation parameter, so DisplayOrientation
            ' stores the enum's underlying value.
            InitGroups(type, Enums._ObjectFormatSource.SingleBase, direction, 0, 0, 1, Thickness, color)
        End Sub

        Friend Sub Initialize(ByVal type As Enums._ObjectNumType, ByVal direction As Enums._LineDirection, ByVal Thickness As Integer, ByVal color As Color)
            InitGroups(type, direction, Thickness, color)
        End Sub

        Friend Sub Init(ByVal type As Enums._ObjectNumType, ByVal direction As Enums._LineDirection, ByVal Thickness As Integer, ByVal color As Color)
            Initialize(type, direction, Thickness, color)
        End Sub

        Friend Sub Reset(ByVal type As Enums._ObjectNumType, ByVal direction As Enums._LineDirection, ByVal Thickness As Integer, ByVal color As Color)
            Initialize(type, direction, Thickness, color)
        End Sub

        Friend Sub Defaults(ByVal type As Enums._ObjectNumType, ByVal direction As Enums._LineDirection, ByVal Thickness As Integer, ByVal color As Color)
            Initialize(type, direction, Thickness, color)
        End Sub

        Friend Sub SetValues(ByVal type As Enums._ObjectNumType, ByVal direction As Enums._LineDirection, ByVal Thickness As Integer, ByVal color As Color)
            Initialize(type, direction, Thickness, color)
        End Sub

        Friend Sub DefineLine(ByVal type As Enums._ObjectNumType, ByVal direction As Enums._LineDirection, ByVal Thickness As Integer, ByVal color As Color)
            Initialize(type, direction, Thickness, color)
        End Sub

        Friend Sub DefinePen(ByVal type As Enums._ObjectNumType, ByVal direction As Enums._LineDirection, ByVal Thickness As Integer, ByVal color As Color)
            Initialize(type, direction, Thickness, color)
        End Sub

        Friend Sub MakeLine(ByVal type As Enums._ObjectNumType, ByVal direction As Enums._LineDirection, ByVal Thickness As Integer, ByVal color As Color)
            Initialize(type, direction, Thickness, color)
        End Sub

        Friend Sub Make(ByVal type As Enums._ObjectNumType, ByVal direction As Enums._LineDirection, ByVal Thickness As Integer, ByVal color As Color)
            Initialize(type, direction, Thickness, color)
        End Sub

        Friend Sub BasedOn(ByVal type As Enums._ObjectNumType, ByVal direction As Enums._LineDirection, ByVal Thickness As Integer, ByVal color As Color)
            Initialize(type, direction, Thickness, color)
        End Sub

        Friend Sub Erase_LineStructure(ByVal type As Enums._ObjectNumType, ByVal direction As Enums._LineDirection, ByVal Thickness As Integer, ByVal color As Color)
            Initialize(type, direction, Thickness, color)
        End Sub

        Friend Sub Erase_FrameStructure(ByVal type As Enums._ObjectNumType, ByVal direction As Enums._LineDirection, ByVal Thickness As Integer, ByVal color As Color)
            Initialize(type, direction, Thickness, color)
        End Sub

        ''' <summary>Deserialize is the name some callers use for Parse.</summary>
        Friend Sub Deserialize(ByVal s As String)
            Parse(s)
        End Sub

        ''' <summary>
        ''' Reads the layout Serialize writes: field 1 Version, 2 Active, 3 NumGroups, 4
        ''' DisplayOrientation, 5 FormatSource, then one nested line string per group from field 6
        ''' on. x(0) is preset from resource 2624 before ParseFields runs, and the reads start at
        ''' index 1.
        ''' </summary>
        Friend Sub Parse(ByVal s As String)
            Dim x(), ans As String
            Dim n, i As Integer
            ReDim x(0)
            x(0) = ResourceStrings.GetString(2624)
            ans = s
            ' n, as returned by ParseFields, decides below whether the text is a usable record or
            ' whether defaults apply.
            n = LineParser.ParseFields(ans, Tolerances.LineGroupsSeparator, x)

            ' One field or fewer counts as no record. The group then falls back to group mode with
            ' a diagonal direction, thickness 1 and light gray, through the four-argument
            ' InitGroups.
            If n <= 1 Then
                InitGroups(Enums._ObjectNumType.Group, Enums._LineDirection.Diagonal, 1, System.Drawing.Color.LightGray)
                Exit Sub
            End If

            i = 0
            i = i + 1
            Version = CInt(ColorConversion.ToDouble2(x(i)))
            i = i + 1
            Active = CInt(ColorConversion.ToDouble2(x(i)))
            i = i + 1
            NumGroups = CInt(ColorConversion.ToDouble2(x(i)))
            ' A stored count of 1 is read as 0. The record then has a single entry, Group(0), and
            ' only field 6 is read as a line.
            If NumGroups = 1 Then NumGroups = 0
            ' Group is sized before the loop writes into it. For example, a count of 3 gives
            ' Group(0) to Group(3), filled from fields 6 to 9.
            ReDim Group(NumGroups)
            i = i + 1
            DisplayOrientation = CInt(ColorConversion.ToDouble2(x(i)))
            i = i + 1
            FormatSource = CType(ColorConversion.ToDouble2(x(i)), Enums._ObjectFormatSource)


            Dim j As Integer
            For j = 0 To NumGroups
                ' Each line is read inside its own Try. A field that fails to deserialize, or an
                ' index past the end of x, resets only that entry to a light gray line via
                ' Initialize(0, 0, 0, 1, ...), and the remaining entries still load.
                Try
                    i = i + 1

                    Group(j).Deserialize(x(i))
                Catch ex As Exception
                    Group(j).Initialize(0, 0, 0, 1, System.Drawing.Color.LightGray)
                End Try
            Next j
        End Sub


        ''' <summary>
        ''' Writes the fields in the order Parse reads them, joined by LineGroupsSeparator, with
        ''' FormatSource as its integer value and one nested line string per entry.
        ''' </summary>
        Friend Function Serialize() As String
            Dim s, d As String

            d = Tolerances.LineGroupsSeparator

            s = Version.ToString
            s = s & d & Active.ToString

            s = s & d & NumGroups.ToString
            s = s & d & DisplayOrientation.ToString

            s = s & d & CInt(FormatSource).ToString

            Dim j As Integer

            ' The loop runs from 0 to NumGroups, so Group must have at least NumGroups + 1
            ' entries; InitGroups and Parse both size it that way.
            For j = 0 To NumGroups
                s = s & d & Group(j).Serialize
            Next j

            Serialize = s
        End Function

    End Structure


    ''' <summary>
    ''' Bundles a line group with its end additions, three integer options, Alpha, NumCalcs, PN,
    ''' Length and the X0, X1, Y0 and Y1 values. It round-trips them as LineSeparator-delimited
    ''' text.
    ''' </summary>
    <Serializable()> _
    Structure LineType
        Implements ICloneable
        Public Version As Integer
        Public Active As Integer
        Public Line As LineGroupsStructure
        Public LineAddEnds As LineAddEndsType

        Public Option1 As Integer
        Public Option2 As Integer
        Public Option3 As Integer

        Public Alpha As Double
        Public ID As Integer
        Public NumCalcs As Integer

        Public PN As PenType

        Public Length As Integer
        Public X0 As Integer
        Public X1 As Integer
        Public Y0 As Integer
        Public Y1 As Integer


        ''' <summary>
        ''' Line, LineAddEnds and PN go through their own Clone methods. For Line that rebuilds the
        ''' Group array, so changing the copy's lines does not affect this value. The other members
        ''' are plain value copies.
        ''' </summary>
        Function Clone() As Object Implements ICloneable.Clone
            Dim x As New LineType

            x.Version = Version
            x.Active = Active
            x.Alpha = Alpha
            x.ID = ID
            x.Length = Length

            x.Line = CType(Me.Line.Clone, LineGroupsStructure)
            x.LineAddEnds = CType(Me.LineAddEnds.Clone, LineAddEndsType)

            x.NumCalcs = NumCalcs
            x.Option1 = Option1
            x.Option2 = Option2
            x.Option3 = Option3

            x.PN = CType(PN.Clone, PenType)

            x.X0 = X0
            x.X1 = X1
            x.Y0 = Y0
            x.Y1 = Y1


            Clone = x
        End Function


        ''' <summary>
        ''' Field layout, matching Serialize: 1 Version, 2 Active, 3 Line, 4 LineAddEnds, 5 to 7
        ''' Option1 to Option3, 8 Alpha, 9 NumCalcs, 10 PN, 11 Length, 12 to 15 X0, X1, Y0, Y1. A
        ''' full record therefore has 15 fields.
        ''' </summary>
        Friend Sub Parse(ByVal s As String)
            Dim x(), ans As String
            Dim n, i As Integer
            ReDim x(0)
            x(0) = ResourceStrings.GetString(2624)
            ans = s
            n = LineParser.ParseFields(ans, Tolerances.LineSeparator, x)

            ' Eight fields or fewer counts as a short record and every member is reset. Line and
            ' PN parse resource text 50052 instead of being set field by field, Alpha becomes
            ' 0.05, NumCalcs 20 and Length 1.
            If n <= 8 Then
                Version = 0
                Active = 0
                Line.Parse(ResourceStrings.GetString(50052))
                LineAddEnds.Initialize(0)
                Option1 = 0
                Option2 = 0
                Option3 = 0
                Alpha = 0.05
                NumCalcs = 20
                PN.Deserialize(ResourceStrings.GetString(50052))
                Length = 1
                X0 = 0
                X1 = 0
                Y0 = 0
                Y1 = 0
                Exit Sub
            End If

            i = 0
            i = i + 1
            Version = CInt(ColorConversion.ToDouble2(x(i)))
            i = i + 1
            Active = CInt(ColorConversion.ToDouble2(x(i)))

            i = i + 1
            ' The whole nested group arrives as one field. This holds only while the group's own
            ' text never contains LineSeparator, otherwise it would be split into several fields
            ' and shift every later position.
            Line.Parse(x(i))
            i = i + 1
            LineAddEnds.Deserialize(x(i))

            i = i + 1
            Option1 = CInt(ColorConversion.ToDouble2(x(i)))
            i = i + 1
            Option2 = CInt(ColorConversion.ToDouble2(x(i)))
            i = i + 1
            Option3 = CInt(ColorConversion.ToDouble2(x(i)))

            i = i + 1
            Alpha = ColorConversion.ToDouble2(x(i))
            i = i + 1
            NumCalcs = CInt(ColorConversion.ToDouble2(x(i)))

            i = i + 1
            PN.Deserialize(x(i))
            i = i + 1
            Length = CInt(ColorConversion.ToDouble2(x(i)))
            i = i + 1
            X0 = CInt(ColorConversion.ToDouble2(x(i)))
            i = i + 1
            X1 = CInt(ColorConversion.ToDouble2(x(i)))
            i = i + 1
            Y0 = CInt(ColorConversion.ToDouble2(x(i)))
            i = i + 1
            Y1 = CInt(ColorConversion.ToDouble2(x(i)))

        End Sub


        ''' <summary>
        ''' The order here must match Parse field for field. A new member has to go in at the same
        ''' position in both, or every later field is read into the wrong member.
        ''' </summary>
        Friend Function Serialize() As String
            Dim s, d As String

            d = Tolerances.LineSeparator

            s = Version.ToString
            s = s & d & Active.ToString

            s = s & d & Line.Serialize
            s = s & d & LineAddEnds.Serialize

            s = s & d & Option1.ToString
            s = s & d & Option2.ToString
            s = s & d & Option3.ToString

            s = s & d & Alpha.ToString
            s = s & d & NumCalcs.ToString

            s = s & d & PN.Serialize
            s = s & d & Length.ToString
            s = s & d & X0.ToString
            s = s & d & X1.ToString
            s = s & d & Y0.ToString
            s = s & d & Y1.ToString

            Serialize = s
        End Function

    End Structure


    ''' <summary>
    ''' Pairs a line group and its end additions with a text value, stored as
    ''' Line1Separator-delimited text in the order Version, Active, Line, LineAddEnds, Txt.
    ''' </summary>
    <Serializable()> _
    Structure Line1Type
        Implements ICloneable

        Public Version As Integer

        Public Active As Integer
        Public Line As LineGroupsStructure
        Public LineAddEnds As LineAddEndsType

        Public Txt As String

        Function Clone() As Object Implements ICloneable.Clone
            Dim x As New Line1Type

            x.Version = Version

            x.Active = Active
            x.Line = CType(Me.Line.Clone, LineGroupsStructure)
            x.LineAddEnds = CType(Me.LineAddEnds.Clone, LineAddEndsType)
            x.Txt = Txt

            Clone = x
        End Function


        ''' <summary>
        ''' Reads the five fields from index 1 in the order Serialize writes them; the nested Line
        ''' string is handed whole to LineGroupsStructure.Parse.
        ''' </summary>
        Friend Sub Parse(ByVal s As String)
            Dim x(), ans As String
            Dim n, i As Integer
            ReDim x(0)
            x(0) = ResourceStrings.GetString(2624)
            ans = s
            n = LineParser.ParseFields(ans, Tolerances.Line1Separator, x)

            ' Three fields or fewer resets the record. Here LineAddEnds is cleared member by
            ' member, where LineType's Parse calls Initialize(0) instead.
            If n <= 3 Then
                Version = 0
                Active = 0
                Line.Parse(ResourceStrings.GetString(50052))
                Txt = ""
                LineAddEnds.Active = 0
                LineAddEnds.AddToEnd = 0
                LineAddEnds.AddToStart = 0
                Exit Sub
            End If

            i = 0
            i = i + 1
            Version = CInt(ColorConversion.ToDouble2(x(i)))
            i = i + 1
            Active = CInt(ColorConversion.ToDouble2(x(i)))
            i = i + 1
            Line.Parse(x(i))
            i = i + 1
            LineAddEnds.Deserialize(x(i))
            i = i + 1
            ' Txt is taken as raw text with no number conversion. Serialize appends it last as it
            ' stands, so it comes back whole only if it contains no Line1Separator.
            Txt = (x(i))

        End Sub

        ''' <summary>
        ''' Writes Version, Active, the line group, the add-ends and Txt in the order Parse reads
        ''' them. assignOutputString and ToSerializedString give the same string.
        ''' </summary>
        Friend Function Serialize() As String
            Dim d As String = Tolerances.Line1Separator
            Return Version.ToString & d & Active.ToString & d & Line.Serialize() & d & LineAddEnds.Serialize() & d & Txt
        End Function

        Friend Function assignOutputString() As String
            Return Serialize()
        End Function

        Friend Function ToSerializedString() As String
            Return Serialize()
        End Function

    End Structure

    ''' <summary>
    ''' Holds the plot line and CLLine, each with its own fill group, so a plot's line styling can
    ''' be copied as one value.
    ''' </summary>
    <Serializable()> _
    Structure LinePlotLineType
        Implements ICloneable

        Public Version As Integer

        Public PlotLine As LineType
        Public PlotLineShade As FillGroupsStructure
        Public CLLine As LineType
        Public CLShade As FillGroupsStructure
        ''' <summary>
        ''' Each of the four members is replaced by its own Clone result, so the copy does not share
        ''' the LineType groups of this value.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim x As New LinePlotLineType

            x.Version = Version

            x.PlotLine = CType(PlotLine.Clone, LineType)
            x.PlotLineShade = CType(PlotLineShade.Clone, FillGroupsStructure)
            x.CLLine = CType(CLLine.Clone, LineType)
            x.CLShade = CType(CLShade.Clone, FillGroupsStructure)

            Clone = x
        End Function


    End Structure

    <Serializable()> _
    Partial Structure MetaType
        Implements ICloneable

        Public Version As Integer
        ''' <summary>
        ''' AxisLoc and the other array members below hold one entry per axis, indexes 0 to 3, once
        ''' Initialize has sized them.
        ''' </summary>
        Public AxisLoc() As Integer
        Public iAxisActive() As Integer
        Public AxisLineLoc() As Integer
        Public AxisLabelLoc() As Integer
        Public AxisExactLoc() As Integer

        Public Title1() As Integer
        Public Title2() As Integer

        Public iX As Integer
        Public iY As Integer
        Public iPlot() As Integer

        Public iExtend() As Integer
        Public iExtendActive() As Integer

        Public HiHort As Integer
        Public HiVert As Integer
        Public LoHort As Integer
        Public LoVert As Integer

        Public HiGrp As Integer
        Public LoGrp As Integer
        Public HiNum As Integer
        Public LoNum As Integer

        Public Rotated As Boolean
        Public HortDirection As Integer
        Public VertDirection As Integer

        Public Bottom As Integer

        Public Intercept() As Double

        Public LegendTop As Integer
        Public LegendLeft As Integer
        Public LegendLength As Integer
        Public Placement As Integer
        Public RightEdge As Integer

        Public ShowAxis() As Integer
        Public ShowLegend As Integer
        Public Slope() As Double
        Public TitleTop2 As Integer

        Public TitleBottom1 As Integer
        Public TitleBottom2 As Integer
        Public TitleLeft1 As Integer
        Public TitleLeft2 As Integer
        Public TitleRight1 As Integer

        Public TitleRight2 As Integer
        Public Max As Double()
        Public Min As Double()

        ''' <summary>
        ''' Gives every per-axis array its four entries (axes 0 to 3) and the values Parse uses for
        ''' a short record: all zero, with iExtendActive on for each axis.
        ''' </summary>
        Friend Sub Initialize()
            Version = 0
            ' Initialize must run before Parse, because Parse writes into these arrays by index
            ' without sizing them first.
            ReDim AxisLoc(3), iAxisActive(3), AxisLineLoc(3), AxisLabelLoc(3), AxisExactLoc(3)
            ReDim Title1(3), Title2(3), iPlot(3), iExtend(3), iExtendActive(3), ShowAxis(3)
            ReDim Intercept(3), Slope(3), Max(3), Min(3)
            For i As Integer = 0 To 3
                iExtendActive(i) = 1
            Next i
            iX = 0 : iY = 0
            HiHort = 0 : HiVert = 0 : LoHort = 0 : LoVert = 0
            HiGrp = 0 : LoGrp = 0 : HiNum = 0 : LoNum = 0
            Rotated = False : HortDirection = 0 : VertDirection = 0
            Bottom = 0 : LegendTop = 0 : LegendLeft = 0 : LegendLength = 0 : Placement = 0 : RightEdge = 0
            ShowLegend = 0
            TitleTop2 = 0 : TitleBottom1 = 0 : TitleBottom2 = 0 : TitleLeft1 = 0 : TitleLeft2 = 0 : TitleRight1 = 0 : TitleRight2 = 0
        End Sub

        ''' <summary>
        ''' Array.Clone gives each array member a new array holding the same Integer or Double
        ''' values, so the copy's per-axis entries change independently. Arrays that are Nothing
        ''' stay Nothing.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim x As New MetaType

            x.Version = Version

            If AxisLoc IsNot Nothing Then
                x.AxisLoc = CType(AxisLoc.Clone, Integer())
            End If
            If iAxisActive IsNot Nothing Then
                x.iAxisActive = CType(iAxisActive.Clone, Integer())
            End If

            If AxisLineLoc IsNot Nothing Then
                x.AxisLineLoc = CType(AxisLineLoc.Clone, Integer())
            End If
            If AxisLabelLoc IsNot Nothing Then
                x.AxisLabelLoc = CType(AxisLabelLoc.Clone, Integer())
            End If
            If AxisExactLoc IsNot Nothing Then
                x.AxisExactLoc = CType(AxisExactLoc.Clone, Integer())
            End If

            If Title1 IsNot Nothing Then
                x.Title1 = CType(Title1.Clone, Integer())
            End If

            If Title2 IsNot Nothing Then
                x.Title2 = CType(Title2.Clone, Integer())
            End If


            x.iX = iX
            x.iY = iY

            If iPlot IsNot Nothing Then x.iPlot = CType(iPlot.Clone, Integer())

            If iExtend IsNot Nothing Then x.iExtend = CType(iExtend.Clone, Integer())
            If iExtendActive IsNot Nothing Then x.iExtendActive = CType(iExtendActive.Clone, Integer())

            x.HiHort = HiHort
            x.HiVert = HiVert
            x.LoHort = LoHort
            x.LoVert = LoVert

            x.HiGrp = HiGrp
            x.LoGrp = LoGrp
            x.HiNum = HiNum
            x.LoNum = LoNum

            x.Rotated = Rotated
            x.HortDirection = HortDirection
            x.VertDirection = VertDirection
            x.Bottom = Bottom

            If Me.Intercept IsNot Nothing Then
                x.Intercept = CType(Me.Intercept.Clone, Double())
            End If
            x.LegendTop = LegendTop
            x.LegendLeft = LegendLeft
            x.LegendLength = LegendLength
            x.Placement = Placement
            x.RightEdge = RightEdge
            If Me.ShowAxis IsNot Nothing Then
                x.ShowAxis = CType(Me.ShowAxis.Clone, Integer())
            End If
            x.ShowLegend = Me.ShowLegend
            If Me.Slope IsNot Nothing Then
                x.Slope = CType(Me.Slope.Clone, Double())
            End If
            x.TitleTop2 = TitleTop2
            x.TitleBottom1 = TitleBottom1
            x.TitleBottom2 = TitleBottom2
            x.TitleLeft1 = TitleLeft1
            x.TitleLeft2 = TitleLeft2
            x.TitleRight1 = TitleRight1
            x.TitleRight2 = TitleRight2
            If Me.Max IsNot Nothing Then
                x.Max = CType(Me.Max.Clone, Double())
            End If

            If Me.Min IsNot Nothing Then
                x.Min = CType(Me.Min.Clone, Double())
            End If

            Clone = x
        End Function

        ''' <summary>
        ''' Reads 32 fields in this order: 1 Version; 2 to 5 AxisLoc for axes 2, 3, 0, 1; 6 to 9
        ''' iExtend and iExtendActive for axes 0 and 1; 10 to 13 the same for axes 2 and 3; 14
        ''' Bottom; 15 to 19 LegendTop, LegendLeft, LegendLength, Placement, RightEdge; 20 to 23
        ''' ShowAxis; 24 ShowLegend; 25 to 32 Title1 and Title2. iX, iY, iAxisActive, Intercept,
        ''' Slope, Max and Min are not touched.
        ''' </summary>
        Friend Sub Parse(ByVal s As String)
            Dim x(), ans As String
            Dim n, i, j As Integer
            ReDim x(0)
            x(0) = ResourceStrings.GetString(2624)
            ans = s
            n = LineParser.ParseFields(ans, Tolerances.MetaSeparator, x)

            ' Twenty-three fields or fewer takes the short-record path. It zeroes the members the
            ' full path reads and turns iExtendActive on for all four axes, writing into arrays
            ' that must already be sized.
            If n <= 23 Then

                i = 0
                Version = 0

                Me.AxisLoc(2) = 0
                Me.AxisLoc(3) = 0
                Me.AxisLoc(0) = 0
                Me.AxisLoc(1) = 0

                Me.iExtend(0) = 0
                Me.iExtend(1) = 0
                Me.iExtendActive(0) = 1
                Me.iExtendActive(1) = 1

                Me.iExtend(2) = 0
                Me.iExtend(3) = 0
                Me.iExtend(3) = 0
                Me.iExtendActive(2) = 1
                Me.iExtendActive(3) = 1


                Me.Bottom = 0

                Me.LegendTop = 0
                Me.LegendLeft = 0
                Me.LegendLength = 0
                Me.Placement = 0
                Me.RightEdge = 0


                Me.ShowAxis(0) = 0
                Me.ShowAxis(1) = 0
                Me.ShowAxis(2) = 0
                Me.ShowAxis(3) = 0
                Me.ShowLegend = 0
                Me.Title1(2) = 0
                Me.Title2(2) = 0
                Me.Title1(3) = 0
                Me.Title2(3) = 0
                Me.Title1(0) = 0
                Me.Title2(0) = 0
                Me.Title1(1) = 0
                Me.Title2(1) = 0
                Exit Sub
            End If

            ' j advances by one field per assignment. The axis order 2, 3, 0, 1 must match how the
            ' record was written; swapping two lines would swap the values between axes.
            j = 0
            j = j + 1
            Version = CInt(ColorConversion.ToDouble2(x(j)))

            j = j + 1
            Me.AxisLoc(2) = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.AxisLoc(3) = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.AxisLoc(0) = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.AxisLoc(1) = CInt(ColorConversion.ToDouble2(x(j)))

            j = j + 1
            Me.iExtend(0) = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.iExtend(1) = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.iExtendActive(0) = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.iExtendActive(1) = CInt(ColorConversion.ToDouble2(x(j)))

            j = j + 1
            Me.iExtend(2) = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.iExtend(3) = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.iExtendActive(2) = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.iExtendActive(3) = CInt(ColorConversion.ToDouble2(x(j)))

            j = j + 1
            Me.Bottom = CInt(ColorConversion.ToDouble2(x(j)))

            j = j + 1
            Me.LegendTop = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.LegendLeft = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.LegendLength = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.Placement = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.RightEdge = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.ShowAxis(0) = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.ShowAxis(1) = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.ShowAxis(2) = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.ShowAxis(3) = CInt(ColorConversion.ToDouble2(x(j)))

            j = j + 1
            Me.ShowLegend = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            ' Title1 and Title2 come in pairs per axis, again in axis order 2, 3, 0, 1, with the
            ' last pair taken from field 32.
            Me.Title1(2) = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.Title2(2) = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.Title1(3) = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.Title2(3) = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.Title1(0) = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.Title2(0) = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.Title1(1) = CInt(ColorConversion.ToDouble2(x(j)))
            j = j + 1
            Me.Title2(1) = CInt(ColorConversion.ToDouble2(x(j)))
        End Sub


    End Structure

End Module
End Namespace
