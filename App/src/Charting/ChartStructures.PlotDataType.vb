' Holds the value-type records behind a chart: plotted points with per-axis error summaries, pen
' and dash settings, overall plot settings, axis and legend layout, and number and date
' formatting. The Clone methods here copy field by field, give arrays their own copies and pass
' nested records through their own Clone, so an edited copy leaves the source's arrays and nested
' records alone. Pen, plot, layout and format settings each flatten to one separator-joined
' string. The pen, plot and format records read that string back by position, so writer and reader
' must list fields in the same order, and text that is too short falls back to that record's
' defaults.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module ChartStructures

	''' <summary>
	''' One point record: raw coordinates typed Object, scaled coordinates as Double, integer group
	''' and flag fields, a text label, and one ErrorDataType for each axis.
	''' </summary>
	<Serializable()> _
	Public Structure PlotArrayType
		Implements ICloneable

		Public F As Double
		Public W As Double
		Public X As Object
		Public Y As Object
		Public Z As Object
		Public Resid As Double
		Public RStudent As Double
		Public Row As Integer
		Public XScaled As Double
		Public YScaled As Double
		Public ZScaled As Double
		Public Group As Integer
		Public Subject As Integer
		Public Grp1 As Integer
		Public Grp2 As Integer
		Public Grp3 As Integer
		Public Grp4 As Integer
		Public Text As String
		Public Censor As Integer
		Public Changed As Integer
		Public ErrX As ErrorDataType
		Public ErrY As ErrorDataType
		Public ErrZ As ErrorDataType

		''' <summary>
		''' Returns a boxed copy that callers cast back to PlotArrayType.
		''' </summary>
		Friend Function [Clone]() As Object Implements System.ICloneable.Clone

			Dim retval As PlotArrayType

			retval.F = F
			retval.W = W
			' X, Y and Z are Object, so only the references are copied and the clone refers to the
			' same objects as the original.
			retval.X = X
			retval.Y = Y
			retval.Z = Z
			retval.Resid = Resid
			retval.RStudent = RStudent
			retval.Row = Row
			retval.XScaled = XScaled
			retval.YScaled = YScaled
			retval.ZScaled = ZScaled
			retval.Group = Group
			retval.Subject = Subject
			retval.Grp1 = Grp1
			retval.Grp2 = Grp2
			retval.Grp3 = Grp3
			retval.Grp4 = Grp4
			retval.Text = Text
			retval.Censor = Censor
			retval.Changed = Changed
			' The error records go through ErrorDataType.Clone, so each copy gets its own Vals
			' array rather than sharing the original's.
			retval.ErrX = CType(ErrX.Clone, ErrorDataType)
			retval.ErrY = CType(ErrY.Clone, ErrorDataType)
			retval.ErrZ = CType(ErrZ.Clone, ErrorDataType)

			Return retval
		End Function
	End Structure

	''' <summary>
	''' Describes the spread of one axis: a count, the raw values, the bar ends, the usual
	''' descriptive statistics and bounds set by the user.
	''' </summary>
	<Serializable()> _
	Public Structure ErrorDataType
		Implements ICloneable

		Public N As Double
		Public Vals() As Double
		Public BarLow As Double
		Public BarHigh As Double
		Public Mean As Double
		Public Median As Double
		Public Min As Double
		Public Max As Double
		Public Range As Double
		Public Variance As Double
		Public SD As Double
		Public SE As Double
		Public UserDelta As Double
		Public UserLowerBound As Double
		Public UserUpperBound As Double

		Friend Function [Clone]() As Object Implements System.ICloneable.Clone

			Dim retval As ErrorDataType

			retval.N = N
			' Vals may be Nothing, and the copy then keeps Nothing instead of failing on Clone;
			' otherwise the copy gets a separate array, so changing one record's values does not
			' reach the other.
			If Not Vals Is Nothing Then
				retval.Vals = CType(Vals.Clone, Double())
			End If
			retval.BarLow = BarLow
			retval.BarHigh = BarHigh
			retval.Mean = Mean
			retval.Median = Median
			retval.Min = Min
			retval.Max = Max
			retval.Range = Range
			retval.Variance = Variance
			retval.SD = SD
			retval.SE = SE
			retval.UserDelta = UserDelta
			retval.UserLowerBound = UserLowerBound
			retval.UserUpperBound = UserUpperBound

			Return retval
		End Function
	End Structure


	<Serializable()> _
	Public Partial Structure PenType
		Implements System.ICloneable

		Public Version As Integer
		Public Color As Integer
		''' <summary>
		''' ColorX holds a full Color next to the integer Color; Serialize writes both, with ColorX
		''' as its ARGB integer.
		''' </summary>
		Public ColorX As System.Drawing.Color
		Public Pattern As Integer
		Public Pen As Integer
		Public Width As Integer
		Public PenX As Integer

		''' <summary>
		''' Reads the seven fields Serialize writes, in the same order. Six fields or fewer reset
		''' the pen to black, with width 1 and every other setting at zero. The default pen itself
		''' serializes to seven fields, so it passes the check when read back.
		''' </summary>
		Friend Sub Deserialize(ByVal s As String)
			' ParseFields receives this one-element seeded array and returns a count, and that
			' count picks the branch below; values are read from index 1 upward, so slot 0 is
			' never read as a pen setting.
			Dim strArray() As String = New String(0) {StringTable2.GetText(2624)}

			Dim numwords As Integer = LineParser.ParseFields(s, ReportSettings.PenSeparator, strArray)
			If (numwords <= 6) Then
				Version = 0
				Color = System.Drawing.Color.Black.ToArgb
				' ColorX is built from the same ARGB value as Color, so the two color fields agree
				' on the default.
				ColorX = System.Drawing.Color.FromArgb(System.Drawing.Color.Black.ToArgb)
				Pattern = 0
				Pen = 0
				Width = 1
				PenX = 0
			Else
				Dim i As Integer = 0
				' Skips slot 0, so Version comes from index 1.
				i += 1

				Version = CInt(ColorConversion.ToDouble2(strArray(i)))
				i += 1

				Color = CInt(ColorConversion.ToDouble2(strArray(i)))
				i += 1

				' ColorX was stored as an ARGB integer and is rebuilt with FromArgb; a named color
				' comes back as a plain ARGB color, which Color.Equals does not treat as equal to
				' the named one.
				ColorX = System.Drawing.Color.FromArgb(CInt(ColorConversion.ToDouble2(strArray(i))))
				i += 1

				Pattern = CInt(ColorConversion.ToDouble2(strArray(i)))
				i += 1

				Pen = CInt(ColorConversion.ToDouble2(strArray(i)))
				i += 1

				Width = CInt(ColorConversion.ToDouble2(strArray(i)))
				i += 1

				PenX = CInt(ColorConversion.ToDouble2(strArray(i)))
			End If
		End Sub

		''' <summary>
		''' Joins the seven pen settings with PenSeparator, in the order Deserialize reads them.
		''' </summary>
		Friend Function Serialize() As String
			Dim colon As String = ReportSettings.PenSeparator

			Dim s As String = Version.ToString
			s += colon & Color.ToString
			s += colon & ColorX.ToArgb.ToString
			s += colon & Pattern.ToString
			s += colon & Pen.ToString
			s += colon & Width.ToString
			s += colon & PenX.ToString

			Return s
		End Function

	    ''' <summary>
	    ''' Returns a boxed copy that callers cast back to PenType. Structure fields go through their own
	    ''' Clone and arrays are copied, so the copy shares nothing with the original.
	    ''' </summary>
	    Friend Function Clone() As Object Implements ICloneable.Clone
	        ' Every field is a value type, so assigning them member by member gives a separate
	        ' copy.
	        Dim Copy As New PenType
	        With Copy
	            .Version = Version
	            .Color = Color
	            .ColorX = ColorX
	            .Pattern = Pattern
	            .Pen = Pen
	            .Width = Width
	            .PenX = PenX
	        End With
	        Return Copy
	    End Function
	End Structure

	''' <summary>
	''' Dash settings: two integer settings, a Single dash array and eight dash and space integer
	''' pairs. Clone copies the array separately from the sixteen integers.
	''' </summary>
	<Serializable()> _
	Public Structure PatternStructure
		Implements ICloneable

		Public PatternChoice As Integer
		Public LastNonZero As Integer
		Public DashArray() As Single
		Public Dash1 As Integer
		Public Space1 As Integer
		Public Dash2 As Integer
		Public Space2 As Integer
		Public Dash3 As Integer
		Public Space3 As Integer
		Public Dash4 As Integer
		Public Space4 As Integer
		Public Dash5 As Integer
		Public Space5 As Integer
		Public Dash6 As Integer
		Public Space6 As Integer
		Public Dash7 As Integer
		Public Space7 As Integer
		Public Dash8 As Integer
		Public Space8 As Integer

		Public Function [Clone]() As Object Implements System.ICloneable.Clone

			Dim retval As PatternStructure

			retval.PatternChoice = PatternChoice
			retval.LastNonZero = LastNonZero
			' A missing DashArray stays Nothing in the copy; otherwise the copy gets its own
			' array.
			If Not DashArray Is Nothing Then
				retval.DashArray = CType(DashArray.Clone, Single())
			End If
			retval.Dash1 = Dash1
			retval.Dash2 = Dash2
			retval.Dash3 = Dash3
			retval.Dash4 = Dash4
			retval.Dash5 = Dash5
			retval.Dash6 = Dash6
			retval.Dash7 = Dash7
			retval.Dash8 = Dash8
			retval.Space1 = Space1
			retval.Space2 = Space2
			retval.Space3 = Space3
			retval.Space4 = Space4
			retval.Space5 = Space5
			retval.Space6 = Space6
			retval.Space7 = Space7
			retval.Space8 = Space8

			Return CType(retval, Object)
		End Function

	End Structure

	<Serializable()> _
	Public Partial Structure PlotDataType
		Implements System.ICloneable

		Public Version As Integer
		''' <summary>
		''' Four entries, 0 to 3; Serialize and ParseText handle them in the order 2, 3, 0, 1.
		''' </summary>
		Public Margin() As Integer
		Public DataHeight As Integer
		Public DataWidth As Integer
		Public PlotType As Integer
		Public Orientation As Integer
		Public Overlay As Integer
		Public Alpha As Double
		Public N As Integer
		Public ShowBackgroundFill As Integer
		Public ShowInteriorFill As Integer
		Public ShowBackgroundFrame As Integer
		Public BackgroundFrame As LineGroupsStructure
		''' <summary>
		''' Not set by Initialize, not written by Serialize and not read by ParseText; only Clone
		''' carries it.
		''' </summary>
		Public BackgroundFrameAddEnds As LineAddEndsType
		Public BackgroundFill As FillStructure
		Public BackgroundTransparency As Integer
		Public InteriorTransparency As Integer
		Public InteriorFill As FillStructure
		Public NumPolys As Integer
		Public NumConfLimits As Integer
		Public NumSplines As Integer
		Public SmoothSize As Integer
		''' <summary>
		''' Not stored in the serialized text; ParseText reallocates it, so its entries return to
		''' zero after every load.
		''' </summary>
		Public LogScale() As Integer
		''' <summary>
		''' iX and iY are not serialized, and ParseText leaves them as they were.
		''' </summary>
		Public iX As Integer
		Public iY As Integer
		Public XMin As Double
		Public XMax As Double
		Public YMin As Double
		Public YMax As Double
		Public ZMin As Double
		Public ZMax As Double
		Public XAxisSet As Integer
		Public YAxisSet As Integer
		Public ZAxisSet As Integer
		Public iGridLine1() As Integer
		Public iGridLine2() As Integer
		Public NumGroups As Integer
		Public NumGroupVars As Integer
		Public MaxGroupVars As Integer
		''' <summary>
		''' Slot 0 is not used by Serialize or ParseText; slots 1 to NumGroupVars hold the stored
		''' values.
		''' </summary>
		Public GroupVars() As Integer
		Public DataLabelVar As Integer
		Public RadiusVar As Integer
		Public RadiusPctMin As Integer
		Public RadiusPctMax As Integer
		Public Xadd As Double
		Public Yadd As Double
		Public Xpower As Integer
		Public Ypower As Integer
		Public Xprobscale As Integer
		Public Yprobscale As Integer
		Public YProbshape As Double
		Public XProbShape As Double

		''' <summary>
		''' Defaults: 12-pixel margins, a 500 by 500 data area, alpha 0.05, N 100, both fills and the
		''' frame from their default text, and every range, group and axis setting at zero. Margin
		''' and LogScale get four entries (0 to 3), the grid line pairs two.
		''' </summary>
		Friend Sub Initialize()
			Version = 0
			' ReDim allocates fresh zeroed arrays and drops any earlier contents. GroupVars gets
			' one slot because NumGroupVars is reset to 0 below, so Serialize then writes no group
			' entries.
			ReDim Margin(3), LogScale(3), iGridLine1(1), iGridLine2(1), GroupVars(0)
			For k As Integer = 0 To 3
				Margin(k) = 12
			Next k
			DataWidth = 500 : DataHeight = 500
			PlotType = 0 : Orientation = 0 : Overlay = 0
			Alpha = 0.05 : N = 100
			' The two fills and the frame all parse the same string-table text as their default.
			BackgroundFill.Parse(StringTable2.GetText(50052))
			BackgroundFrame.Parse(StringTable2.GetText(50052))
			InteriorFill.Parse(StringTable2.GetText(50052))
			BackgroundTransparency = 0 : InteriorTransparency = 0
			ShowBackgroundFill = 1 : ShowBackgroundFrame = 0 : ShowInteriorFill = 1
			NumPolys = 2 : NumConfLimits = 100 : NumSplines = 100 : SmoothSize = 1
			iX = 0 : iY = 0
			XMin = 0 : XMax = 0 : YMin = 0 : YMax = 0 : ZMin = 0 : ZMax = 0
			XAxisSet = 0 : YAxisSet = 0 : ZAxisSet = 0
			NumGroups = 0 : NumGroupVars = 0 : MaxGroupVars = 0
			DataLabelVar = 0 : RadiusVar = 0 : RadiusPctMin = 0 : RadiusPctMax = 0
			Xadd = 0 : Yadd = 0 : Xpower = 0 : Ypower = 0
			Xprobscale = 0 : Yprobscale = 0 : YProbshape = 0 : XProbShape = 0
		End Sub

		''' <summary>
		''' The settings joined with ChDel2 in the order ParseText reads them; GroupVars 1 to
		''' NumGroupVars follow MaxGroupVars.
		''' </summary>
		Friend Function Serialize() As String
			Dim S As String = ReportSettings.ChDel2
			Dim St As String = Version.ToString
			' Margins go out as index 2, 3, 0, 1, not in index order, and ParseText reads them
			' back in that order.
			St &= S & Margin(2) & S & Margin(3) & S & Margin(0) & S & Margin(1)
			St &= S & DataHeight & S & DataWidth & S & PlotType & S & Orientation & S & Overlay
			St &= S & Alpha.ToString & S & N & S & ShowBackgroundFill & S & ShowBackgroundFrame & S & ShowInteriorFill
			' Each nested structure writes its own serialized text as a single field here.
			St &= S & BackgroundFrame.Serialize & S & BackgroundFill.Serialize
			St &= S & BackgroundTransparency & S & InteriorTransparency & S & InteriorFill.Serialize
			St &= S & NumPolys & S & NumConfLimits & S & NumSplines & S & SmoothSize
			St &= S & XMin.ToString & S & XMax.ToString & S & YMin.ToString & S & YMax.ToString & S & ZMin.ToString & S & ZMax.ToString
			St &= S & XAxisSet & S & YAxisSet & S & ZAxisSet
			' Grid line values are written with index 1 before index 0.
			St &= S & iGridLine1(1) & S & iGridLine2(1) & S & iGridLine1(0) & S & iGridLine2(0)
			St &= S & NumGroups & S & NumGroupVars & S & MaxGroupVars
			' Writes GroupVars(1) through GroupVars(NumGroupVars) and skips slot 0, so the array
			' needs at least NumGroupVars + 1 entries. The record has 52 + NumGroupVars fields: 52
			' with no group variables, 55 with three.
			For k As Integer = 1 To NumGroupVars
				St &= S & GroupVars(k)
			Next k
			St &= S & DataLabelVar & S & RadiusVar & S & RadiusPctMin & S & RadiusPctMax
			St &= S & Xadd.ToString & S & Yadd.ToString & S & Xpower & S & Ypower
			St &= S & Xprobscale & S & Yprobscale & S & YProbshape.ToString & S & XProbShape.ToString
			Return St
		End Function

		''' <summary>Reads what Serialize writes; ten fields or fewer give the Initialize defaults.</summary>
		Friend Sub ParseText(ByVal text As String)
			' ParseFields receives this seeded one-element array; the values start at c(1).
			Dim c() As String = {StringTable2.GetText(2624)}
			' A full record from Serialize has at least 52 fields, so this cutoff only falls back
			' to defaults for empty or very short text.
			If LineParser.ParseFields(text, ReportSettings.ChDel2, c) <= 10 Then
				Initialize()
				Exit Sub
			End If
			' Allocating before any value is read means arrays are never reused from an earlier
			' state. GroupVars is sized later, from the count in the text.
			ReDim Margin(3), LogScale(3), iGridLine1(1), iGridLine2(1)
			Dim j As Integer = 0
			' j is incremented before each read, so Version comes from c(1). Every line below must
			' keep the exact order Serialize writes.
			j += 1 : Version = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : Margin(2) = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : Margin(3) = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : Margin(0) = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : Margin(1) = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : DataHeight = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : DataWidth = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : PlotType = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : Orientation = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : Overlay = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : Alpha = ColorConversion.ToDouble2(c(j))
			j += 1 : N = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : ShowBackgroundFill = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : ShowBackgroundFrame = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : ShowInteriorFill = CInt(ColorConversion.ToDouble2(c(j)))
			' The frame and the two fills parse their own field text, in the same positions
			' Serialize used.
			j += 1 : BackgroundFrame.Parse(c(j))
			j += 1 : BackgroundFill.Parse(c(j))
			j += 1 : BackgroundTransparency = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : InteriorTransparency = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : InteriorFill.Parse(c(j))
			j += 1 : NumPolys = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : NumConfLimits = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : NumSplines = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : SmoothSize = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : XMin = ColorConversion.ToDouble2(c(j))
			j += 1 : XMax = ColorConversion.ToDouble2(c(j))
			j += 1 : YMin = ColorConversion.ToDouble2(c(j))
			j += 1 : YMax = ColorConversion.ToDouble2(c(j))
			j += 1 : ZMin = ColorConversion.ToDouble2(c(j))
			j += 1 : ZMax = ColorConversion.ToDouble2(c(j))
			j += 1 : XAxisSet = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : YAxisSet = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : ZAxisSet = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : iGridLine1(1) = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : iGridLine2(1) = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : iGridLine1(0) = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : iGridLine2(0) = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : NumGroups = CInt(ColorConversion.ToDouble2(c(j)))
			' From here on, positions depend on this count.
			j += 1 : NumGroupVars = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : MaxGroupVars = CInt(ColorConversion.ToDouble2(c(j)))
			' GroupVars gets slots 0 to NumGroupVars, with slot 0 left zero. For a count of 2, the
			' next two fields go into GroupVars(1) and GroupVars(2), and every later field moves
			' two places along. MaxGroupVars was read but does not size the array.
			ReDim GroupVars(NumGroupVars)
			For k As Integer = 1 To NumGroupVars
				j += 1 : GroupVars(k) = CInt(ColorConversion.ToDouble2(c(j)))
			Next k
			j += 1 : DataLabelVar = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : RadiusVar = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : RadiusPctMin = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : RadiusPctMax = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : Xadd = ColorConversion.ToDouble2(c(j))
			j += 1 : Yadd = ColorConversion.ToDouble2(c(j))
			j += 1 : Xpower = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : Ypower = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : Xprobscale = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : Yprobscale = CInt(ColorConversion.ToDouble2(c(j)))
			j += 1 : YProbshape = ColorConversion.ToDouble2(c(j))
			j += 1 : XProbShape = ColorConversion.ToDouble2(c(j))
		End Sub


		''' <summary>
		''' Arrays are copied only when present, so a record never passed through Initialize or
		''' ParseText clones with Nothing arrays. Nested structures go through their own Clone.
		''' </summary>
		Friend Function [Clone]() As Object Implements System.ICloneable.Clone

			Dim retval As PlotDataType

			retval.Version = Version
			If Not Margin Is Nothing Then
				retval.Margin = CType(Margin.Clone, Integer())
			End If
			retval.DataHeight = DataHeight
			retval.DataWidth = DataWidth
			retval.PlotType = PlotType
			retval.Orientation = Orientation
			retval.Overlay = Overlay
			retval.Alpha = Alpha
			retval.N = N
			retval.ShowBackgroundFill = ShowBackgroundFill
			retval.ShowInteriorFill = ShowInteriorFill
			retval.ShowBackgroundFrame = ShowBackgroundFrame
			retval.BackgroundFrame = CType(BackgroundFrame.Clone, LineGroupsStructure)
			' Copied here even though Serialize does not write it.
			retval.BackgroundFrameAddEnds = CType(BackgroundFrameAddEnds.Clone, LineAddEndsType)
			retval.BackgroundFill = CType(BackgroundFill.Clone, FillStructure)
			retval.BackgroundTransparency = BackgroundTransparency
			retval.InteriorTransparency = InteriorTransparency
			retval.InteriorFill = CType(InteriorFill.Clone, FillStructure)
			retval.NumPolys = NumPolys
			retval.NumConfLimits = NumConfLimits
			retval.NumSplines = NumSplines
			retval.SmoothSize = SmoothSize
			If Not LogScale Is Nothing Then
				retval.LogScale = CType(LogScale.Clone, Integer())
			End If
			retval.iX = iX
			retval.iY = iY
			retval.XMin = XMin
			retval.XMax = XMax
			retval.YMin = YMin
			retval.YMax = YMax
			retval.ZMin = ZMin
			retval.ZMax = ZMax
			retval.XAxisSet = XAxisSet
			retval.YAxisSet = YAxisSet
			retval.ZAxisSet = ZAxisSet
			If Not iGridLine1 Is Nothing Then
				retval.iGridLine1 = CType(iGridLine1.Clone, Integer())
			End If
			If Not iGridLine2 Is Nothing Then
				retval.iGridLine2 = CType(iGridLine2.Clone, Integer())
			End If
			retval.NumGroups = NumGroups
			retval.NumGroupVars = NumGroupVars
			retval.MaxGroupVars = MaxGroupVars
			If Not GroupVars Is Nothing Then
				retval.GroupVars = CType(GroupVars.Clone, Integer())
			End If
			retval.DataLabelVar = DataLabelVar
			retval.RadiusVar = RadiusVar
			retval.RadiusPctMin = RadiusPctMin
			retval.RadiusPctMax = RadiusPctMax
			retval.Xadd = Xadd
			retval.Yadd = Yadd
			retval.Xpower = Xpower
			retval.Ypower = Ypower
			retval.Xprobscale = Xprobscale
			retval.Yprobscale = Yprobscale
			retval.YProbshape = YProbshape
			retval.XProbShape = XProbShape

			' Returned boxed; callers cast it back to PlotDataType.
			Return CType(retval, Object)
		End Function

	End Structure

	Public Partial Structure MetaType
		Implements System.ICloneable

		''' <summary>
		''' Writes 32 fields joined with MetaSeparator: the version, axis locations in the order 2,
		''' 3, 0, 1, then extend values and their active flags in pairs (0 and 1, then 2 and 3), six
		''' layout and legend values, the four axis flags, the legend flag, and the title pairs in
		''' the order 2, 3, 0, 1. A reader must take them in exactly this order.
		''' </summary>
		Friend Function Serialize() As String
			Dim colon As String = ReportSettings.MetaSeparator

			Dim s As String = Me.Version.ToString
			s += colon & Me.AxisLoc(2).ToString
			s += colon & Me.AxisLoc(3).ToString
			s += colon & Me.AxisLoc(0).ToString
			s += colon & Me.AxisLoc(1).ToString
			s += colon & Me.iExtend(0).ToString
			s += colon & Me.iExtend(1).ToString
			s += colon & Me.iExtendActive(0).ToString
			s += colon & Me.iExtendActive(1).ToString
			s += colon & Me.iExtend(2).ToString
			s += colon & Me.iExtend(3).ToString
			s += colon & Me.iExtendActive(2).ToString
			s += colon & Me.iExtendActive(3).ToString
			s += colon & Me.Bottom.ToString
			s += colon & Me.LegendTop.ToString
			s += colon & Me.LegendLeft.ToString
			s += colon & Me.LegendLength.ToString
			s += colon & Me.Placement.ToString
			s += colon & Me.RightEdge.ToString
			s += colon & Me.ShowAxis(0).ToString
			s += colon & Me.ShowAxis(1).ToString
			s += colon & Me.ShowAxis(2).ToString
			s += colon & Me.ShowAxis(3).ToString
			s += colon & Me.ShowLegend.ToString
			s += colon & Me.Title1(2).ToString
			s += colon & Me.Title2(2).ToString
			s += colon & Me.Title1(3).ToString
			s += colon & Me.Title2(3).ToString
			s += colon & Me.Title1(0).ToString
			s += colon & Me.Title2(0).ToString
			s += colon & Me.Title1(1).ToString
			s += colon & Me.Title2(1).ToString

			Return s
		End Function

	End Structure

	''' <summary>
	''' Number and date display settings, plus the two output strings that BuildFormatStrings builds
	''' from them. Serialize stores the output strings too, so a loaded record keeps the strings it
	''' was written with.
	''' </summary>
	<Serializable()> _
	Public Structure NumberFormatStructure
		Implements ICloneable

		Public Version As Integer
		Public NumFormatCategory As _NumFormatCategory
		Public DecimalsAuto As Boolean
		Public NumCustomDecimals As Integer
		Public UseThousandsSep As Boolean
		Public SpaceBeforePercent As Boolean
		Public LowerCaseE As Boolean
		Public SpaceBeforeE As Boolean
		Public NegParenth As Boolean
		Public CurrencySymbol As String
		Public CurrencySymAfter As Boolean
		Public CurrencySymAddSpace As Boolean
		Public SpecialNumFormatString As String
		Public CustomNumFormatString As String
		Public DateFormatCategory As _DateFormatCategory
		Public DateFormatString As String
		Public CustomDateFormatString As String
		''' <summary>
		''' BuildFormatStrings uses this count, not NumCustomDecimals, for every built-in numeric
		''' category; ResetDefaults leaves it unchanged.
		''' </summary>
		Public NumDecimals As Integer
		Public OutNumberFormatString As String
		Public OutDateFormatString As String
		''' <summary>
		''' Copied by Clone, but not written by Serialize and not set by Deserialize or
		''' ResetDefaults.
		''' </summary>
		Public VarDataType As ValueModule.DataKind

		''' <summary>
		''' Every field is a value or a string, and strings are immutable, so neither copy's text
		''' can be changed through the other.
		''' </summary>
		Friend Function [Clone]() As Object Implements System.ICloneable.Clone

			Dim retval As NumberFormatStructure

			retval.Version = Me.Version
			retval.NumFormatCategory = Me.NumFormatCategory
			retval.DecimalsAuto = Me.DecimalsAuto
			retval.NumCustomDecimals = Me.NumCustomDecimals
			retval.UseThousandsSep = Me.UseThousandsSep
			retval.SpaceBeforePercent = Me.SpaceBeforePercent
			retval.LowerCaseE = Me.LowerCaseE
			retval.SpaceBeforeE = Me.SpaceBeforeE
			retval.NegParenth = Me.NegParenth
			retval.CurrencySymbol = Me.CurrencySymbol
			retval.CurrencySymAfter = Me.CurrencySymAfter
			retval.CurrencySymAddSpace = Me.CurrencySymAddSpace
			retval.SpecialNumFormatString = Me.SpecialNumFormatString
			retval.CustomNumFormatString = Me.CustomNumFormatString
			retval.DateFormatCategory = Me.DateFormatCategory
			retval.DateFormatString = Me.DateFormatString
			retval.CustomDateFormatString = Me.CustomDateFormatString
			retval.NumDecimals = Me.NumDecimals
			retval.OutNumberFormatString = Me.OutNumberFormatString
			retval.OutDateFormatString = Me.OutDateFormatString
			retval.VarDataType = Me.VarDataType

			Return retval
		End Function

		''' <summary>
		''' Restores the built-in defaults for the given category and then rebuilds the output
		''' strings. For example, Currency gives thousands separators on, with the currency symbol
		''' placed before the number and no space.
		''' </summary>
		Friend Sub ResetDefaults(ByVal NumFormatCategory As Integer)
			'make everything default
			Version = 0
			Me.NumFormatCategory = CType(NumFormatCategory, _NumFormatCategory)
			DecimalsAuto = True
			NumCustomDecimals = 2
			UseThousandsSep = False
			SpaceBeforePercent = False
			LowerCaseE = False
			SpaceBeforeE = False
			NegParenth = False
			' The symbol comes from ValueModule.CultureSettings rather than a fixed value.
			CurrencySymbol = ValueModule.CultureSettings.CurrencySymbol
			CurrencySymAfter = False
			CurrencySymAddSpace = False
			SpecialNumFormatString = ""
			CustomNumFormatString = ""
			DateFormatCategory = _DateFormatCategory.Date
			DateFormatString = ""
			CustomDateFormatString = ""
			' The category sets the separator last and overrides the False set above; only
			' Currency turns it on.
			If Me.NumFormatCategory = _NumFormatCategory.Currency Then
				UseThousandsSep = True
			Else
				UseThousandsSep = False
			End If

			'setup output strings
			BuildFormatStrings()
		End Sub

		''' <summary>
		''' Builds OutNumberFormatString and OutDateFormatString from the settings. Serialize writes
		''' the stored output strings as they are, so call this after any edit and before
		''' serializing.
		''' </summary>
		Friend Sub BuildFormatStrings()
			Dim s As String
			'setup output strings
			Select Case Me.NumFormatCategory
				Case _NumFormatCategory.Number
					' Each built-in numeric category starts from the thousands-separator part
					' joined to the decimals part. The helpers that follow receive s to add their
					' own pieces, and NegParenth is applied last in each case.
					s = FormatHelpers.ThousandsSep(UseThousandsSep) & FormatHelpers.NumDecimalsStr(Me.NumDecimals)
					FormatHelpers.NegParenth(Me.NegParenth, s)
				Case _NumFormatCategory.Currency
					s = FormatHelpers.ThousandsSep(UseThousandsSep) & FormatHelpers.NumDecimalsStr(Me.NumDecimals)
					FormatHelpers.JoinWithSeparator(Me.CurrencySymbol, Me.CurrencySymAddSpace, Me.CurrencySymAfter, s)
					FormatHelpers.NegParenth(Me.NegParenth, s)
				Case _NumFormatCategory.Percentage
					s = FormatHelpers.ThousandsSep(UseThousandsSep) & FormatHelpers.NumDecimalsStr(Me.NumDecimals)
					FormatHelpers.PercentString(Me.SpaceBeforePercent, s)
					FormatHelpers.NegParenth(Me.NegParenth, s)
				Case _NumFormatCategory.Scientific
					' Scientific always passes False, so UseThousandsSep has no effect here.
					s = FormatHelpers.ThousandsSep(False) & FormatHelpers.NumDecimalsStr(Me.NumDecimals)
					FormatHelpers.Scientific(Me.LowerCaseE, Me.SpaceBeforeE, s)
					FormatHelpers.NegParenth(Me.NegParenth, s)
				Case _NumFormatCategory.Special
					' Special strips symbols from its stored string, Custom uses its string
					' unchanged, and None gives an empty format.
					s = FormatHelpers.StripSymbols(Me.SpecialNumFormatString)
				Case _NumFormatCategory.Custom
					s = Me.CustomNumFormatString
				Case _NumFormatCategory.None
					s = ""
			End Select
			Me.OutNumberFormatString = s

			Select Case Me.DateFormatCategory
				' Date, Time and DateTime all share DateFormatString.
				Case _DateFormatCategory.Date, _DateFormatCategory.Time, _DateFormatCategory.DateTime
					s = Me.DateFormatString
				Case _DateFormatCategory.Custom
					s = Me.CustomDateFormatString
				Case _DateFormatCategory.None
					s = ""
			End Select
			Me.OutDateFormatString = s
		End Sub

		''' <summary>
		''' Reads the 20 fields Serialize writes, by position. Sixteen fields or fewer call
		''' ResetDefaults(0), so the category becomes the member whose value is 0 and the output
		''' strings are rebuilt.
		''' </summary>
		Friend Sub Deserialize(ByVal s As String)
			Dim sep As String = ReportSettings.FormatSeparator

			Dim strArray() As String = New String(0) {StringTable2.GetText(2624)}
			Dim numwords As Integer = LineParser.ParseFields(s, sep, strArray)

			If numwords <= 16 Then
				ResetDefaults(0)
			Else
				Dim i As Integer = 0

				i += 1
				Version = CInt(ColorConversion.ToDouble2(strArray(i)))

				i += 1
				NumFormatCategory = CType(CInt(ColorConversion.ToDouble2(strArray(i))), _NumFormatCategory)

				i += 1
				' Serialize writes booleans as True or False, which CBool reads back; any other
				' text throws InvalidCastException.
				DecimalsAuto = CBool(strArray(i))

				i += 1
				NumCustomDecimals = CInt(ColorConversion.ToDouble2(strArray(i)))

				i += 1
				UseThousandsSep = CBool(strArray(i))

				i += 1
				SpaceBeforePercent = CBool(strArray(i))

				i += 1
				LowerCaseE = CBool(strArray(i))

				i += 1
				SpaceBeforeE = CBool(strArray(i))

				i += 1
				NegParenth = CBool(strArray(i))

				i += 1
				' String settings are taken exactly as stored, with no conversion.
				CurrencySymbol = strArray(i)

				i += 1
				CurrencySymAfter = CBool(strArray(i))

				i += 1
				CurrencySymAddSpace = CBool(strArray(i))

				i += 1
				SpecialNumFormatString = strArray(i)

				i += 1
				CustomNumFormatString = strArray(i)

				i += 1
				DateFormatCategory = CType(CInt(ColorConversion.ToDouble2(strArray(i))), _DateFormatCategory)

				i += 1
				DateFormatString = strArray(i)

				i += 1
				CustomDateFormatString = strArray(i)

				i += 1
				NumDecimals = CInt(ColorConversion.ToDouble2(strArray(i)))

				i += 1
				' The output strings are loaded as written, not rebuilt, so they match the stored
				' record even where BuildFormatStrings would now give something else.
				OutNumberFormatString = strArray(i)

				i += 1
				OutDateFormatString = strArray(i)
			End If
		End Sub

		''' <summary>
		''' Joins the 20 settings with FormatSeparator in Deserialize's order; enums go out as
		''' integers and booleans as True or False. ToString is called on each string field, so none
		''' of them may be Nothing.
		''' </summary>
		Friend Function Serialize() As String
			Dim colon As String = ReportSettings.FormatSeparator

			Dim s As String = Version.ToString
			s += colon & ((CInt(NumFormatCategory)).ToString)
			s += colon & (DecimalsAuto.ToString)
			s += colon & (NumCustomDecimals.ToString)
			s += colon & (UseThousandsSep.ToString)
			s += colon & (SpaceBeforePercent.ToString)
			s += colon & (LowerCaseE.ToString)
			s += colon & (SpaceBeforeE.ToString)
			s += colon & (NegParenth.ToString)
			s += colon & (CurrencySymbol.ToString)
			s += colon & (CurrencySymAfter.ToString)
			s += colon & (CurrencySymAddSpace.ToString)
			s += colon & (SpecialNumFormatString.ToString)
			s += colon & (CustomNumFormatString.ToString)
			s += colon & ((CInt(DateFormatCategory)).ToString)
			s += colon & (DateFormatString.ToString)
			s += colon & (CustomDateFormatString.ToString)
			s += colon & (NumDecimals.ToString)
			s += colon & (OutNumberFormatString.ToString)
			s += colon & (OutDateFormatString.ToString)

			Return s
		End Function
	End Structure


End Module
End Namespace
