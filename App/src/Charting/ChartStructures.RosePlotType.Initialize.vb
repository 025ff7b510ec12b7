' Puts a rose plot's settings structure into a complete default state in one call. Initialize
' first sizes the axis array through ChartHelpers.InitializeAxes and resets the nested legend,
' label, plot-data and meta objects. It then overwrites their fields with rose-specific values, so
' those resets must come first for the later values to stay. Arrays are resized with ReDim to an
' upper bound, so each one holds bound + 1 elements, index 0 included. The axis 1 and axis 2
' reference settings are cloned from axes 0 and 3, so those two must be fully set before the
' clones are taken.
Namespace Charting
Partial Module ChartStructures
	
	Partial Public Structure RosePlotType
		Implements System.ICloneable
		
		''' <summary>
		''' Rebuilds every default in place on this structure; because RosePlotType is a value type,
		''' calling it on a copy leaves the original unchanged.
		''' </summary>
		Public Sub Initialize()
			
			' Every later step indexes Axis(0) through Axis(3), so this call must leave at least
			' four elements.
			ChartHelpers.InitializeAxes(3, Axis)

			' Both grid-line arrays get two slots, 0 and 1; further down slot 0 is set up as a
			' vertical dark red line and slot 1 as a horizontal dark blue one.
			ReDim GridLine1(1)
			ReDim GridLine2(1)
			
			Legend.Reset()
			Labs.Reset()
			' PlotData is initialized here, before its size, fill and margin fields are assigned
			' further down, so those assignments are the values that remain.
			PlotData.Initialize()
			Meta.Reset()
			
			DataType = 0
			MagnitudeType = 0
			Direction = 0
			ReferenceAngle = 0
			
			'Interior Objects
			InteriorObjects = 1
			' The default radii nest from the centre outwards: mean symbols and mean lines at 80,
			' interior objects at 90, raw data at 95 and the reference circle at 110.
			InteriorObjectsRadius = 90
			InteriorObjectsBins = 8
			InteriorObjectsMax = 0
			
			ShowInteriorObjectsFills = 1
			InteriorObjectsFills.Initialize(BRAVATRO.Enums._ObjectNumType.Group, BRAVATRO.Enums._ObjectFormatSource.Multiple, Color.LightBlue, 0)
			
			ShowInteriorObjectsBorders = 1
			InteriorObjectsBorders.Active = 0
			InteriorObjectsBorders.Line.InitGroups(BRAVATRO.Enums._ObjectNumType.Group, BRAVATRO.Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, Color.Black)
			InteriorObjectsBorders.LineAddEnds.Defaults(0)
			InteriorObjectsBorders.Option1 = 0
			
			
			'Raw Data
			RawDataBins = 0
			RawDataRadius = 95
			RawDataWidth = 10
			
			
			'Mean Symbols
			ShowMeanSymbols = 1
			' Uses the same arguments as the main Symbols setup further down, except that the
			' colour is red instead of white.
			MeanSymbols.Initialize(1, BRAVATRO.Enums._ObjectNumType.Group, BRAVATRO.Enums._ObjectFormatSource.Multiple, 0, Color.Red, 100, 0, 140, 80)
			MeanSymbolRadius = 80
			
			
			'Reference Circle
			ShowReferenceCircle = 1
			ReferenceCircle.Defaults(BRAVATRO.Enums._ObjectNumType.One, BRAVATRO.Enums._LineDirection.Diagonal, 1, Color.Black)
			ReferenceCircleAddEnds.Defaults(0)
			ReferenceCircleRadius = 110
			
			
			'Mean Lines
			ShowMeanLines = 1
			MeanLines.Active = 0
			MeanLines.Line.InitGroups(BRAVATRO.Enums._ObjectNumType.Group, BRAVATRO.Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, Color.Black)
			MeanLines.LineAddEnds.Defaults(0)
			MeanLines.Option1 = 0
			MeanLineRadius = 80
			
			
			'Rose Display
			GroupDisplay = 0
			
			RosePetalWidth = 100
			
			HistogramBasePercent = 10
			
			
			'Magnitude Axis
			NumMagnitudeCircles = 5
			' Five magnitude circles and four radial axes are drawn by default, each with its own
			' one-pixel black line style set below.
			NumRadialAxes = 4
			
			MagnitudeCircles.Defaults(BRAVATRO.Enums._ObjectNumType.One, BRAVATRO.Enums._LineDirection.Diagonal, 1, Color.Black)
			MagnitudeCirclesAddEnds.Defaults(0)
			
			MagnitudeLine.Defaults(BRAVATRO.Enums._ObjectNumType.One, BRAVATRO.Enums._LineDirection.Diagonal, 1, Color.Black)
			MagnitudeLineAddEnds.Defaults(0)
			
			RadialAxesLine.Defaults(BRAVATRO.Enums._ObjectNumType.One, BRAVATRO.Enums._LineDirection.Diagonal, 1, Color.Black)
			RadialAxesLineAddEnds.Defaults(0)
			
			AlternateBinFill1.Defaults(Color.White)
			AlternateBinFill2.Defaults(Color.LightGray)
			
			' The magnitude label font's caption is cleared with flag 0 before its layout is
			' reset.
			MagnitudeLabelFont.SetCaption(0, "")
			MagnitudeLabelFont.ResetLayout(1)
			
			ShowMagnitudeCircles = 1
			ShowMagnitudeLabels = 1
			ShowMagnitudeLine = 1
			ShowAlternateBinFill = 1
			
			MagnitudeLabelAngle = 45
			MagnitudeLabelFormat.ResetDefaults(0)
			MagnitudeLabelShiftHorizontal = 0
			' By default, magnitude labels sit at 45 degrees with no horizontal shift and are
			' moved 15 units in the negative vertical direction.
			MagnitudeLabelShiftVertical = -15
			
			
			'Reference Circle and Axis
			ReferenceCircleNumMajorTicks = 8
			ReferenceCircleNumMinorTicks = 2
			ReferenceCircleLabelFormat.ResetDefaults(0)
			ReferenceCircleLabelRadiusAdd = 4
			
			ShowReferenceCircleLabels = 1
			ShowReferenceCircleMajorTickmarks = 1
			ShowReferenceCircleMinorTickmarks = 1
			ReferenceCircleLabelFont.SetCaption(0, "")
			ReferenceCircleLabelFont.ResetLayout(1)
			' The major and minor reference-circle ticks differ only in their first argument (1 vs
			' 0) and their third argument (6 vs 3), the same pairing used for the axis ticks
			' below.
			ReferenceCircleMajorTickmarkFormat.Defaults(1, 1, 6, 0, Color.Black)
			ReferenceCircleMinorTickmarkFormat.Defaults(0, 1, 3, 0, Color.Black)
			
			
			'Legend
			LegendSymbolColorFrom = 0
			BinOffset = 0
			BinOffsetData = 0
			
			
			' The default limits describe 3 groups of 100 points each, with X from 0 to 100
			' allowing fractions and Y from 0 to 360 restricted to whole numbers.
			With DataLimits
				.Version = 0
				
				.NumGroups = 3
				.NumPointsPerGroup = 100
				.Custom = 0
				
				.XMin = 0
				.XMax = 100
				.XIntsOnly = 0
				
				.YMin = 0
				.YMax = 360
				.YIntsOnly = 1
			End With
			
			
			
			NumOrder = 15
			' With NumOrder = 15, Order gets 16 slots, 0 to 15, and the loop fills them as the
			' identity order 0, 1, …, 15.
			ReDim Order(NumOrder)
			For d As Integer = 0 To NumOrder
				Order(d) = d
			Next d
			
			' Both extra-line arrays are given 1001 slots, 0 to 1000, up front.
			ReDim ExtraLines(1000)
			
			ReDim ExtraLineAddEnds(1000)
			
			
			'Plot Defaults
			PlotData.DataWidth = 800
			PlotData.DataHeight = 800
			
			PlotData.BackgroundFrame.Defaults(BRAVATRO.Enums._ObjectNumType.One, BRAVATRO.Enums._LineDirection.Diagonal, 4, Color.Black)
			PlotData.BackgroundFrameAddEnds.Defaults(0)
			PlotData.BackgroundFill.Defaults(Color.White)
			PlotData.InteriorFill.Defaults(Color.White)
			PlotData.BackgroundTransparency = 0
			PlotData.InteriorTransparency = 0
			PlotData.ShowBackgroundFill = 1
			PlotData.ShowBackgroundFrame = 0
			PlotData.ShowInteriorFill = 1
			
			
			'Symbol Defaults
			Symbols.ShowSymbols = 1
			Symbols.Initialize(1, BRAVATRO.Enums._ObjectNumType.Group, BRAVATRO.Enums._ObjectFormatSource.Multiple, 0, Color.White, 100, 0, 140, 80)
			
			ExtraSymbols.ShowSymbols = 1
			ExtraSymbols.Initialize(1, BRAVATRO.Enums._ObjectNumType.One, BRAVATRO.Enums._ObjectFormatSource.Multiple, 1, Color.Red, 100, 0, 140, 80)
			
			' NumSyms comes from ReportSettings.vbmaxsym and sets the sizes of Legend.GroupOrder
			' and Legend.GLab below, so that setting must hold its final value before this call.
			NumSyms = ReportSettings.vbmaxsym
			
			
			'Meta File Defaults
			PlotData.Margin(2) = 12
			PlotData.Margin(3) = 12
			PlotData.Margin(0) = 12
			' Three plot margins default to 12 and the one at index 1 to 30.
			PlotData.Margin(1) = 30
			
			'Titles
			With Labs.Title1(2)
				' Both title texts are set before ReportTitleLayout.BuildDefaultTitles receives
				' Labs, so that call sees them.
				.SetText(1, StringTable2.GetText(531651))
				.ResetLayout(2)
			End With
			
			With Labs.Title2(2)
				.SetText(1, StringTable2.GetText(355407))
				.ResetLayout(2)
			End With
			
			ReportTitleLayout.BuildDefaultTitles(Labs)
			
			
			'Rose Legend
			Legend.Active = 1
			Legend.ActiveOnlyIfMultiGroups = 1
			Legend.NumColumns = 0
			Legend.EntryDirection = 0
			Legend.NumEntryOrder = 3
			' NumEntryOrder = 3 gives four entry slots, 0 to 3, filled in identity order.
			ReDim Legend.EntryOrder(Legend.NumEntryOrder)
			For i As Integer = 0 To Legend.NumEntryOrder
				Legend.EntryOrder(i) = i
			Next i
			
			Legend.Fill.Defaults(Color.Fuchsia)
			
			Legend.Frame.Defaults(BRAVATRO.Enums._ObjectNumType.One, BRAVATRO.Enums._LineDirection.Diagonal, 1, Color.Blue)
			Legend.FrameAddEnds.Defaults(0)
			
			Legend.Label.SetLabel(1, StringTable2.GetText(531665))
			Legend.Label.ResetLayout(5)
			
			Legend.Label2.SetLabel(0, StringTable2.GetText(24828))
			Legend.Label2.ResetLayout(5)
			
			Legend.ShiftH = 0
			Legend.ShiftV = 0
			Legend.Width = 200
			Legend.Height = 200
			Legend.Inside = 0
			Legend.ShowFill = 0
			Legend.ShowFrame = 0
			Legend.ShowGroups = 1
			Legend.MarginInsideBetweenColumns = 10
			Legend.MarginInsideBetweenSymText = 7
			' Each of the four inside margins is 10 and each outside margin is 20.
			Legend.MarginInside(3) = 10
			Legend.MarginInside(0) = 10
			Legend.MarginInside(1) = 10
			Legend.MarginInside(2) = 10
			Legend.Margin(3) = 20
			Legend.Margin(0) = 20
			Legend.Margin(1) = 20
			Legend.Margin(2) = 20
			Legend.SpacingAfter = 0
			Legend.SpacingBefore = 5
			Legend.Order = 0
			Legend.Position = 10
			Legend.Inside = 0
			Legend.Transparency = 0
			Legend.GLabColorSource = 0
			
			
			' GroupOrder has slots 0 to NumSyms, but the loop starts at 1, so slot 0 keeps its
			' default of 0; for example, NumSyms = 4 gives 0, 1, 2, 3, 4.
			ReDim Legend.GroupOrder(NumSyms)
			For i As Integer = 1 To NumSyms
				Legend.GroupOrder(i) = i
			Next i
			
			Legend.NumGLab = NumSyms
			ReDim Legend.GLab(Legend.NumGLab)
			For i As Integer = 0 To Legend.NumGLab
				' Every group label from 0 to NumSyms is styled by ApplyLegendGroupStyle with kind
				' 1; the T, V and S label arrays below use kinds 2, 3 and 4 in the same way.
				ChartHelpers.ApplyLegendGroupStyle(1, i, Legend.GLab(i))
			Next i
			Legend.GLabUseActualSymSize = 1
			Legend.VertSpacingType = 1
			Legend.GLabSymDisplayType = 0
			
			Legend.TLabColorSource = 0
			Legend.TLabWidthSource = 0
			Legend.NumTLab = 11
			' NumTLab = 11 gives twelve slots, 0 to 11; texts are assigned further down only to
			' slots 1 to 11, after the styling loop has run.
			ReDim Legend.TLab(Legend.NumTLab)
			For i As Integer = 0 To Legend.NumTLab
				ChartHelpers.ApplyLegendGroupStyle(2, i, Legend.TLab(i))
			Next i
			
			Legend.VLabColorSource = 0
			Legend.VLabWidthSource = 0
			Legend.NumVLab = 1
			ReDim Legend.VLab(Legend.NumVLab)
			For i As Integer = 0 To Legend.NumVLab
				ChartHelpers.ApplyLegendGroupStyle(3, i, Legend.VLab(i))
			Next i
			
			Legend.SLabColorSource = 0
			Legend.SLabUseActualSymSize = 1
			Legend.SLabDisplayAsSquares = 0
			Legend.NumSLab = 1
			ReDim Legend.SLab(Legend.NumSLab)
			For i As Integer = 0 To Legend.NumSLab
				ChartHelpers.ApplyLegendGroupStyle(4, i, Legend.SLab(i))
			Next i
			
			
			' These text assignments come after the styling loop, so each label keeps the text set
			' here.
			Legend.TLab(1).TxT.Text = StringTable2.GetText(534257)
			Legend.TLab(2).TxT.Text = StringTable2.GetText(534272)
			Legend.TLab(3).TxT.Text = StringTable2.GetText(534283)
			Legend.TLab(4).TxT.Text = StringTable2.GetText(534292)
			Legend.TLab(5).TxT.Text = StringTable2.GetText(534301)
			Legend.TLab(6).TxT.Text = StringTable2.GetText(57072)
			Legend.TLab(7).TxT.Text = StringTable2.GetText(534310)
			Legend.TLab(8).TxT.Text = StringTable2.GetText(10447)
			Legend.TLab(9).TxT.Text = StringTable2.GetText(106658)
			Legend.TLab(10).TxT.Text = StringTable2.GetText(534327)
			Legend.TLab(11).TxT.Text = StringTable2.GetText(534338)
			
			
			'Plot Lines Defaults
			NumLines = 1
			' ReDim gives Line two slots, but only slot 1 is initialized; the lines are treated as
			' 1-based.
			ReDim Line(NumLines)
			For j As Integer = 1 To NumLines
				With Line(j)
					.Initialize(0, 1, 2, 0, 0, 1, 1, Color.Red, "", "", "", "")
				End With
			Next j
			
			
			' The data bars are switched off on all four axes.
			Axis(0).DataBar.Active = 0
			Axis(1).DataBar.Active = 0
			Axis(2).DataBar.Active = 0
			Axis(3).DataBar.Active = 0
			
			
			With GridLine1(1)
				.Active = 0
				.Txt = ""
				.Line.Defaults(BRAVATRO.Enums._ObjectNumType.One, BRAVATRO.Enums._LineDirection.Horizontal, 1, Color.DarkBlue)
				.LineAddEnds.Defaults(1)
			End With
			
			With GridLine2(1)
				.Active = 0
				.Txt = ""
				.Line.Defaults(BRAVATRO.Enums._ObjectNumType.One, BRAVATRO.Enums._LineDirection.Horizontal, 1, Color.DarkBlue)
				.LineAddEnds.Defaults(1)
			End With
			
			With GridLine1(0)
				.Active = 0
				.Txt = ""
				.Line.Defaults(BRAVATRO.Enums._ObjectNumType.One, BRAVATRO.Enums._LineDirection.Vertical, 1, Color.DarkRed)
				.LineAddEnds.Defaults(1)
			End With
			
			With GridLine2(0)
				.Active = 0
				.Txt = ""
				.Line.Defaults(BRAVATRO.Enums._ObjectNumType.One, BRAVATRO.Enums._LineDirection.Vertical, 1, Color.DarkRed)
				.LineAddEnds.Defaults(1)
			End With
			
			
			'Meta Defaults
			Meta.iExtend(0) = 0
			Meta.iExtend(1) = 0
			Meta.iExtendActive(0) = 1
			Meta.iExtendActive(1) = 1
			
			Meta.iExtend(2) = 0
			Meta.iExtend(3) = 0
			Meta.iExtendActive(2) = 1
			Meta.iExtendActive(3) = 1
			
			
			' All four axes get the same block of defaults: the axis is inactive, it has a
			' vertical one-pixel black line that is itself switched off, and Scale, LogBaseId and
			' LogFormat are identical.
			With Axis(0)
				.Active = 0
				.CrossesAxis = ""
				.TickMajor.Defaults(0, 1, 6, 0, Color.Black)
				.TickMinor.Defaults(0, 1, 3, 0, Color.Black)
				.Scale = 1
				.LogBaseId = 8
				.LogFormat = 0
				.Line.Defaults(BRAVATRO.Enums._ObjectNumType.One, BRAVATRO.Enums._LineDirection.Vertical, 1, Color.Black)
				.LineAddEnds.Defaults(1)
				.Line.Active = 0
			End With
			
			With Axis(1)
				.Active = 0
				.CrossesAxis = ""
				.TickMajor.Defaults(0, 1, 6, 0, Color.Black)
				.TickMinor.Defaults(0, 1, 3, 0, Color.Black)
				.Scale = 1
				.LogBaseId = 8
				.LogFormat = 0
				.Line.Defaults(BRAVATRO.Enums._ObjectNumType.One, BRAVATRO.Enums._LineDirection.Vertical, 1, Color.Black)
				.LineAddEnds.Defaults(1)
				.Line.Active = 0
			End With
			
			With Axis(2)
				.Active = 0
				.CrossesAxis = ""
				.TickMajor.Defaults(0, 1, 6, 0, Color.Black)
				.TickMinor.Defaults(0, 1, 3, 0, Color.Black)
				.Scale = 1
				.LogBaseId = 8
				.LogFormat = 0
				.Line.Defaults(BRAVATRO.Enums._ObjectNumType.One, BRAVATRO.Enums._LineDirection.Vertical, 1, Color.Black)
				.LineAddEnds.Defaults(1)
				.Line.Active = 0
			End With
			
			With Axis(3)
				.Active = 0
				.CrossesAxis = ""
				.TickMajor.Defaults(0, 1, 6, 0, Color.Black)
				.TickMinor.Defaults(0, 1, 3, 0, Color.Black)
				.Scale = 1
				.LogBaseId = 8
				.LogFormat = 0
				.Line.Defaults(BRAVATRO.Enums._ObjectNumType.One, BRAVATRO.Enums._LineDirection.Vertical, 1, Color.Black)
				.LineAddEnds.Defaults(1)
				.Line.Active = 0
			End With
			
			' Axes 0 and 1 share one label text, and axes 2 and 3 share another; the first
			' argument is 1 for axes 0 and 3 and 0 for axes 1 and 2, and each axis gets its own
			' layout code.
			Axis(0).Label.SetText(1, StringTable2.GetText(339243))
			Axis(0).Label.ResetLayout(6)
			
			Axis(1).Label.SetText(0, StringTable2.GetText(339243))
			Axis(1).Label.ResetLayout(7)
			
			Axis(2).Label.SetText(0, StringTable2.GetText(531658))
			Axis(2).Label.ResetLayout(9)
			
			Axis(3).Label.SetText(1, StringTable2.GetText(531658))
			Axis(3).Label.ResetLayout(9)
			
			With Axis(0)
				.Ref.Active = 0
				.Ref.MajorType = 0
				.Ref.MajorCountIn = 5
				.Ref.MajorUnitIn = 10
				.Ref.MajorUnitType = 1 ';1=count,2=unit
				.Ref.MajorList = ""
				.Ref.MinorType = 0
				.Ref.MinorCountIn = 5
				.Ref.MinorList = ""
				.Ref.ExtendMinorTicks = 1
				.Ref.MinHold = 0
				.Ref.MaxHold = 100
				.Ref.MaxLineStr = ""
				.Ref.MaxRefPtStr = ""
				.Ref.MinLineStr = ""
				.Ref.MinRefPtStr = ""
				.Ref.Label.SetLabel(1, "")
				.Ref.Label.ResetLayout(4)
				.Ref.Format.ResetDefaults(0)
				.Ref.Characters = 8
				.Ref.NumRefs = 0
				' With NumRefs = 0, each reference array has exactly one slot, index 0, which is
				' then cleared.
				ReDim .Ref.RefValue(.Ref.NumRefs)
				ReDim .Ref.RefLab(.Ref.NumRefs)
				.Ref.RefValue(0) = 0
				.Ref.RefLab(0) = ""
			End With
			' Axis 1 starts from a clone of axis 0's reference settings and then differs only in
			' its two horizontal alignments, both set to 0, and in having the reference and its
			' label switched off.
			Axis(1).Ref = CType(Axis(0).Ref.Clone(), RefStructure)
			Axis(1).Ref.Label.HortAlign(0) = 0
			Axis(1).Ref.Label.HortAlign(1) = 0
			Axis(1).Ref.Active = 0
			Axis(1).Ref.Label.Active = 0
			
			' Axis 3's reference block mirrors axis 0's, except that its label layout code is 12.
			With Axis(3)
				.Ref.Active = 0
				.Ref.MajorType = 0
				.Ref.MajorCountIn = 5
				.Ref.MajorUnitIn = 10
				.Ref.MajorUnitType = 1 ';1=count,2=unit
				.Ref.MinorType = 0
				.Ref.MinorCountIn = 5
				.Ref.MinorList = ""
				.Ref.ExtendMinorTicks = 1
				.Ref.MinHold = 0
				.Ref.MaxHold = 100
				.Ref.MaxLineStr = ""
				.Ref.MaxRefPtStr = ""
				.Ref.MinLineStr = ""
				.Ref.MinRefPtStr = ""
				.Ref.Label.SetLabel(1, "")
				.Ref.Label.ResetLayout(12)
				.Ref.Format.ResetDefaults(0)
				.Ref.Characters = 8
				.Ref.NumRefs = 0
				ReDim .Ref.RefValue(.Ref.NumRefs)
				ReDim .Ref.RefLab(.Ref.NumRefs)
				.Ref.RefValue(0) = 0
				.Ref.RefLab(0) = ""
			End With
			' Axis 2 is cloned from axis 3 only after axis 3 is complete, then has its reference
			' and its label switched off.
			Axis(2).Ref = CType(Axis(3).Ref.Clone(), RefStructure)
			Axis(2).Ref.Active = 0
			Axis(2).Ref.Label.Active = 0
			
			
			Axis(0).GridMajor.Defaults(0)
			Axis(0).GridMinor.Defaults(0)
			
			Axis(1).GridMajor.Defaults(0)
			Axis(1).GridMinor.Defaults(0)
			
			' The vertical-direction axes 0 and 1 get grid defaults with argument 0, and axes 2
			' and 3 get argument 1.
			Axis(2).GridMajor.Defaults(1)
			Axis(2).GridMinor.Defaults(1)
			Axis(3).GridMajor.Defaults(1)
			Axis(3).GridMinor.Defaults(1)
			
			' These lines run after the grid defaults, so all four major grids end up inactive
			' whatever Defaults set; the minor grids keep whatever state Defaults gave them.
			Axis(0).GridMajor.Active = 0
			Axis(1).GridMajor.Active = 0
			Axis(2).GridMajor.Active = 0
			Axis(3).GridMajor.Active = 0
			
			
		End Sub
		
	End Structure
	
End Module
End Namespace
