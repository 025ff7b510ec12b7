' Resets a bar chart settings structure to a fixed set of defaults and sets axis label directions
' from the chart orientation. SetDefaults overwrites every part: data area, data labels, titles,
' legend, extra lines, grid lines and the four axes with their reference scales. Many arrays are
' re-dimensioned, so earlier contents are discarded rather than merged. Partway through, it calls
' ApplyLayoutByOrientation, which reads PD.Orientation as already set, so the orientation must be
' assigned first. ConfigureBarGroup separately fills one bar-group structure from a plot kind and
' a factor count.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module BarChartRenderer
Partial Public Structure BarChartStructure
		Implements ICloneable
#Region "8. Set Default Routine"
    ''' <summary>
    ''' NumFactors is forced to 1 here, and later steps such as the legend title choice read it, so
    ''' those choices are fixed by this assignment rather than by the caller.
    ''' </summary>
    Friend Sub SetDefaults(ByVal Formtype As _FormType)
			Dim i, iSelGroup As Integer
			Dim iFactor As Integer
			Dim sTitle As String
       BarS.BarOrDot = _BarOrDot.Bar

			Me.Formtype = Formtype
			Me.NumFactors = 1
			Legend.ShowGroups = 1


			'stem and leaf use only
			Legend.Active = 0

			' Pareto-style defaults: a cumulative scale, descending sort and the "other" bucket
			' switched off, with its value and label text still filled in.
			Me.AxisScale = _ParetoScale.Cumulative
			Me.SortOrder = _SortOrder.Descending
			Me.OtherActive = 0
			Me.OtherValue = StringTable2.GetText(5584)
			Me.OtherLabel = StringTable2.GetText(404010)
			' Everything below addresses Axis(0) through Axis(3).
			ChartHelpers.InitializeAxes(3, Me.Axis)

			' ReDim to 1 gives indices 0 and 1: index 1 becomes a horizontal dark-blue line and
			' index 0 a vertical dark-red line further down.
			ReDim Me.GridLine1(1)
			ReDim Me.GridLine2(1)


      ' The sub-structures are reset before their individual fields are assigned, so the explicit
      ' values below are the ones left in place.
      Legend.Initialize()
			Labs.Reset()
			PD.Initialize()
			Meta.Initialize()
			Ex.Version = 0
			Ex.Custom = 0

			' Sample data shape: 8 groups, each with 1 subgroup of 1 point, on a Y range of 0 to
			' 100.
			Ex.NumGroups = 8
			Ex.NumSubGroups = 1
			Ex.NumPointsPerGroup = 1
			Ex.YMin = 0
			Ex.YMax = 100

			iFactor = 1

			ParetoChartRenderer.ResetBarDefaults(Me.NumFactors, BarS)
			BarS.ShowBarChart = 0

			sTitle = StringTable2.GetText(531997)

			Me.GapGroup = 40
			Me.GapSubgroup = 0
			' NumOrder 19 gives Order 20 slots, filled as the identity order 0, 1, …, 19.
			Me.NumOrder = 19
			ReDim Me.Order(Me.NumOrder)

			For i = 0 To Me.NumOrder
				Me.Order(i) = i
			Next

			' Each array gets 1001 slots (0..1000) left at default values.
			ReDim Me.ExtraLines(1000)
			ReDim Me.ExtraLineAddEnds(1000)
			PD.Orientation = 0
			PD.DataWidth = 500
			PD.DataHeight = 500
			' The frame is initialized but hidden (ShowBackgroundFrame = 0), while both fills are
			' shown.
			PD.BackgroundFrame.Initialize(_ObjectNumType.One, _LineDirection.Diagonal, 4, Color.Black)
			PD.BackgroundFrameAddEnds.Initialize(0)
			PD.BackgroundFill.Initialize(Color.White)
			PD.InteriorFill.Initialize(Color.White)
			PD.BackgroundTransparency = 0
			PD.InteriorTransparency = 0
			PD.ShowBackgroundFill = 1
			PD.ShowBackgroundFrame = 0
			PD.ShowInteriorFill = 1
			LineRenderer.InitializeLine(_LineDirection.Vertical, Color.Black, BarS.ConnectBetweenMeans)
			LineRenderer.InitializeLine(_LineDirection.Vertical, Color.Black, BarS.ConnectWithinMeans)
			BarS.ShowConnectBetweenMeans = 0
			BarS.ShowConnectWithinMeans = 0
			Me.NumSyms = ReportSettings.NumSymbols
			iSelGroup = 70
			ExtraSymbols.Initialize(1, _ObjectNumType.One, _ObjectFormatSource.Multiple, 1, Color.Red, 100, 0, 140, 80)
			' Margins 0, 2 and 3 get 12 and margin 1 gets 30.
			PD.Margin(2) = 12
			PD.Margin(3) = 12
			PD.Margin(0) = 12
			PD.Margin(1) = 30

			' The count format uses ResetDefaults(0) and the percentage format uses
			' ResetDefaults(2); both labels start with empty text and font pointer 14.
			DataLabelFormat.ResetDefaults(0)
			DataLabelFormatPct.ResetDefaults(2)
			DataLabelPosition = 0

			DataLabel.InitializeText(0, "")
			DataLabel.SetFontPtr(14)
			DataLabelPct.InitializeText(0, "")
			DataLabelPct.SetFontPtr(14)

			' Only Title1(2) is active with the chart title text; Title2(2) is inactive.
			' BuildDefaultTitles then runs on the whole label set.
			Labs.Title1(2).InitializeLabel(1, sTitle)
			Labs.Title1(2).SetFontPtr(13)
			Labs.Title2(2).InitializeLabel(0, "")
			Labs.Title2(2).SetFontPtr(2)

      ReportTitleLayout.BuildDefaultTitles(Labs)


      Legend.ActiveOnlyIfMultiGroups = 1
			Legend.NumColumns = 0
			Legend.EntryDirection = 0
			' Three entries, 0..2, in identity order.
			Legend.NumEntryOrder = 2
			ReDim Legend.EntryOrder(Legend.NumEntryOrder)
			For i = 0 To Legend.NumEntryOrder
				Legend.EntryOrder(i) = i
			Next
			Legend.Fill.Initialize(Color.Fuchsia)
			Legend.Frame.Initialize(_ObjectNumType.One, _LineDirection.Diagonal, 1, Color.Blue)
			Legend.FrameAddEnds.Initialize(0)
			' sTitle is reused for the legend heading; the choice depends on NumFactors, which is
			' 1 at this point.
			sTitle = StorageHelper.SelectByFactorCount(NumFactors, StringTable2.GetText(531658), StringTable2.GetText(531665))
			Legend.Label.InitializeLegendLabel(1, sTitle)
			Legend.Label.SetFontPtr(5)
			Legend.Label2.InitializeLegendLabel(0, StringTable2.GetText(24828))
			Legend.Label2.SetFontPtr(5)
			Legend.ShiftH = 0
			Legend.ShiftV = 0
			Legend.Width = 200
			Legend.Height = 200
			Legend.Inside = 0
			Legend.ShowFill = 0
			Legend.ShowFrame = 0
			Legend.MarginInsideBetweenColumns = 10
			Legend.MarginInsideBetweenSymText = 7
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
			' GroupOrder gets NumSyms + 1 slots, but the loop starts at 1, so slot 0 keeps its
			' default. Slots 1..NumSyms hold their own index. If NumSyms is 0, the loop does
			' nothing.
			ReDim Legend.GroupOrder(NumSyms)
			For i = 1 To NumSyms
				Legend.GroupOrder(i) = i
			Next


			' GLab styles slots 0..NumSyms with kind 1. TLab (kind 2) has only slot 0 because
			' NumTLab is 0. VLab (kind 3) and SLab (kind 4) each get slots 0 and 1.
			Legend.NumGLab = NumSyms
			ReDim Legend.GLab(Legend.NumGLab)
			For i = 0 To Legend.NumGLab
				ChartHelpers.ApplyLegendGroupStyle(1, i, Legend.GLab(i))
			Next
			Legend.GLabUseActualSymSize = 1
			Legend.VertSpacingType = 1
			Legend.GLabSymDisplayType = _GLabSymCode.GLabSym
			Legend.TLabColorSource = 0
			Legend.TLabWidthSource = _WidthSource.Actual
			Legend.NumTLab = 0
			ReDim Legend.TLab(0)
			For i = 0 To Legend.NumTLab
        ChartHelpers.ApplyLegendGroupStyle(2, i, Legend.TLab(i))

			Next
			Legend.VLabColorSource = 0
			Legend.VLabWidthSource = _WidthSource.Actual
			Legend.NumVLab = 1
			ReDim Legend.VLab(Legend.NumVLab)
      For i = 0 To Legend.NumVLab
				ChartHelpers.ApplyLegendGroupStyle(3, i, Legend.VLab(i))
			Next
			Legend.SLabColorSource = 0
			Legend.SLabUseActualSymSize = 1
			Legend.SLabDisplayAsSquares = _OnOffType.Off
			Legend.NumSLab = 1
			ReDim Legend.SLab(Legend.NumSLab)
			For i = 0 To Legend.NumSLab
        ChartHelpers.ApplyLegendGroupStyle(4, i, Legend.SLab(i))
      Next
      ' Line has slots 0 and 1, but only slot 1 is initialized; slot 0 keeps default values.
      NumLines = 1

			ReDim Line(NumLines)
			For i = 1 To NumLines
        Line(i).Initialize(0, 1, 2, 0, 0, 1, 1, Color.Red, "", "", "", "")
			Next
			' The cumulative line and the bar-extend line share the same text, style and colour,
			' and both start inactive.
			CumLine.Active = 0
			CumLine.Txt = StringTable2.GetText(28068)
			CumLine.Line.Initialize(_ObjectNumType.One, _LineDirection.Horizontal, 1, Color.DarkBlue)
			CumLine.LineAddEnds.Initialize(1)
			BarExtendLine.Active = 0
			BarExtendLine.Txt = StringTable2.GetText(28068)
			BarExtendLine.Line.Initialize(_ObjectNumType.One, _LineDirection.Horizontal, 1, Color.DarkBlue)
			BarExtendLine.LineAddEnds.Initialize(1)
			With GridLine1(1)
				.Active = 0
				.Txt = ""
				.Line.Initialize(_ObjectNumType.One, _LineDirection.Horizontal, 1, Color.DarkBlue)
				.LineAddEnds.Initialize(1)
			End With
			With GridLine2(1)
				.Active = 0
				.Txt = ""
				.Line.Initialize(_ObjectNumType.One, _LineDirection.Horizontal, 1, Color.DarkBlue)
				.LineAddEnds.Initialize(1)
			End With
			With GridLine1(0)

				.Active = 0

				.Txt = ""

        .Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.DarkRed)
				.LineAddEnds.Initialize(1)
			End With
			With GridLine2(0)
				.Active = 0
				.Txt = ""
				.Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.DarkRed)
				.LineAddEnds.Initialize(1)
			End With
			' All four extend indices start with amount 0 and active flag 1.
			Meta.iExtend(0) = 0
			Meta.iExtend(1) = 0
			Meta.iExtendActive(0) = 1
			Meta.iExtendActive(1) = 1
			Meta.iExtend(2) = 0
			Meta.iExtend(3) = 0
			Meta.iExtendActive(2) = 1
			Meta.iExtendActive(3) = 1
			' Axes 0 and 3 are active with major ticks and a visible line, while axes 1 and 2 are
			' off. Axes 0 and 1 use Scale 1 and axes 2 and 3 use Scale 0, matching the label pairs
			' set below.
			With Axis(0)
				.Active = 1
				.CrossesAxis = ""
				.TickMajor.Initialize(1, 1, 6, 0, Color.Black)
				.TickMinor.Initialize(0, 1, 3, 0, Color.Black)
				.Scale = 1
				.LogBaseId = _LogBase.Ten
				.LogFormat = 0
				.Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
				.LineAddEnds.Initialize(1)

			.Line.Active = 1
			End With
			With Axis(1)
				.Active = 0
				.CrossesAxis = ""
				.TickMajor.Initialize(0, 1, 6, 0, Color.Black)
				.TickMinor.Initialize(0, 1, 3, 0, Color.Black)
				.Scale = 1
				.LogBaseId = _LogBase.Ten
				.LogFormat = 0
				.Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
				.LineAddEnds.Initialize(1)

			.Line.Active = 0
			End With
			With Axis(2)
				.Active = 0
				.CrossesAxis = ""
				.TickMajor.Initialize(0, 1, 6, 0, Color.Black)
				.TickMinor.Initialize(0, 1, 3, 0, Color.Black)
				.Scale = 0
				.LogBaseId = _LogBase.Ten
				.LogFormat = 0
				.Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
				.LineAddEnds.Initialize(1)

			.Line.Active = 0
			End With
			With Axis(3)
				.Active = 1
				.CrossesAxis = ""
				.TickMajor.Initialize(1, 1, 6, 0, Color.Black)
				.TickMinor.Initialize(0, 1, 3, 0, Color.Black)
				.Scale = 0
				.LogBaseId = _LogBase.Ten
				.LogFormat = 0
				.Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
				.LineAddEnds.Initialize(1)

			.Line.Active = 1
			End With

			' Runs after all four axes exist and after PD.Orientation was set to 0 above.
			Call ApplyLayoutByOrientation()
			Axis(0).Label.InitializeLabel(1, StringTable2.GetText(339243))

      ' Each axis label gets two SetFontPtr calls in a row. If a call replaces the pointer, the
      ' second value is the one in effect.
      Axis(0).Label.SetFontPtr(8)

      Axis(0).Label.SetFontPtr(6)

      Axis(1).Label.InitializeLabel(0, StringTable2.GetText(339243))

      Axis(1).Label.SetFontPtr(8)

      Axis(1).Label.SetFontPtr(7)

      Axis(2).Label.InitializeLabel(0, StringTable2.GetText(531658))

      Axis(2).Label.SetFontPtr(7)

      Axis(2).Label.SetFontPtr(8)

      Axis(3).Label.InitializeLabel(1, StringTable2.GetText(531658))

      Axis(3).Label.SetFontPtr(6)

      Axis(3).Label.SetFontPtr(8)

        ' Axis 0 reference scale: major type 0 with count 5 and unit 10, one minor, and a single
        ' reference slot holding 0 with an empty label.
        With Me.Axis(0)
          .Ref.Active = 1
          .Ref.MajorType = 0
          .Ref.MajorList = ""
          .Ref.MajorCountIn = 5
          .Ref.MajorUnitIn = 10
          .Ref.MajorUnitType = 1
          .Ref.MajorList = ""

          .Ref.MinorType = 0
          .Ref.MinorCountIn = 1
          .Ref.MinorList = ""

          .Ref.ExtendMinorTicks = 1
          .Ref.MinHold = StringTable2.GetText(5584)
          .Ref.MaxHold = ""
          .Ref.MaxLineStr = ""
          .Ref.MaxRefPtStr = ""
          .Ref.MinLineStr = ""
          .Ref.MinRefPtStr = ""

          .Ref.Label.InitializeRefLabel(1, "")
          .Ref.Label.SetFontPtr(3)
          .Ref.Label.SetFontPtr(4)

          .Ref.Format.ResetDefaults(0)
          .Ref.Characters = 8
          .Ref.NumRefs = 0
          ' NumRefs 0 gives one-slot arrays, so index 0 exists and is set just below.
          ReDim .Ref.RefValue(.Ref.NumRefs)
          ReDim .Ref.RefLab(.Ref.NumRefs)
          .Ref.RefValue(0) = 0
          .Ref.RefLab(0) = ""
        End With


        ' Axis 1 starts from Axis 0's finished reference settings and then changes only the
        ' alignment, active flags and percentage number format. For that reason, this block must
        ' stay after the Axis 0 block.
        Me.Axis(1).Ref = CType(Me.Axis(0).Ref.Clone, ChartStructures.RefStructure)
        Me.Axis(1).Ref.Label.HortAlign(0) = _HorizontalAlign.Right
        Me.Axis(1).Ref.Label.HortAlign(1) = _HorizontalAlign.Left
        Me.Axis(1).Ref.Active = 0
        Me.Axis(1).Ref.Format.NumFormatCategory = _NumFormatCategory.Percentage
        Me.Axis(1).Ref.Label.Active = 0

        ' Axis 3 differs from Axis 0 in MinorType 1, an empty MinHold and the swapped order of the
        ' two font pointers.
        With Me.Axis(3)
          .Ref.Active = 1
          .Ref.MajorType = 0
          .Ref.MajorList = ""
          .Ref.MajorCountIn = 5
          .Ref.MajorUnitIn = 10
          .Ref.MajorUnitType = 1

          .Ref.MinorType = 1
          .Ref.MinorCountIn = 1
          .Ref.MinorList = ""

          .Ref.ExtendMinorTicks = 1
          .Ref.MinHold = ""
          .Ref.MaxHold = ""
          .Ref.MaxLineStr = ""
          .Ref.MaxRefPtStr = ""
          .Ref.MinLineStr = ""
          .Ref.MinRefPtStr = ""

          .Ref.Label.InitializeRefLabel(1, "")
          .Ref.Label.SetFontPtr(4)
          .Ref.Label.SetFontPtr(3)

          .Ref.Format.ResetDefaults(0)
          .Ref.Characters = 8
          .Ref.NumRefs = 0
          ReDim .Ref.RefValue(.Ref.NumRefs)
          ReDim .Ref.RefLab(.Ref.NumRefs)
          .Ref.RefValue(0) = 0
          .Ref.RefLab(0) = ""
        End With


        ' Axis 2 is derived from Axis 3 in the same way Axis 1 is derived from Axis 0, so it
        ' depends on the block above being complete.
        Me.Axis(2).Ref = CType(Me.Axis(3).Ref.Clone, ChartStructures.RefStructure)
        With Me.Axis(2)
          .Ref.Active = 0
          .Ref.Label.Active = 0
          .Ref.Label.HortAlign(0) = _HorizontalAlign.Right
          .Ref.Label.HortAlign(1) = _HorizontalAlign.Left
        End With

        ' Grids are off for axes 0 and 1 and on for axes 2 and 3.
        Axis(0).GridMajor.Initialize(0)
				Axis(0).GridMinor.Initialize(0)
				Axis(1).GridMajor.Initialize(0)
				Axis(1).GridMinor.Initialize(0)
				Axis(2).GridMajor.Initialize(1)
				Axis(2).GridMinor.Initialize(1)
				Axis(3).GridMajor.Initialize(1)
				Axis(3).GridMinor.Initialize(1)

		End Sub
#End Region

		''' <summary>
		''' Fills one bar-group structure in place through ByRef. Common flags are set first, then
		''' the plot kind picks bar or dot styling, and then the factor count picks the fill and
		''' symbol source.
		''' </summary>
		Private Sub ConfigureBarGroup(ByVal Charttype As PlotKind, ByVal FactorNum As Integer, ByRef sBarStruc As BoxPlotModule.BarStructure)
			sBarStruc.Active = 0
			sBarStruc.PercentWidth = 100
			sBarStruc.ShowBorder = 1
			sBarStruc.ShowFill = 1
			sBarStruc.ShowSymbol = 1

			sBarStruc.ShowConnectWithinMeans = 0


			' Plot kinds other than the three listed leave BarOrDot, ShowLine,
			' ShowConnectBetweenMeans and Stack unchanged.
			Select Case Charttype
				Case PlotKind.ExtendedBar
          sBarStruc.BarOrDot = _BarOrDot.Bar
					sBarStruc.ShowLine = 1
					sBarStruc.ShowConnectBetweenMeans = 0
					sBarStruc.Stack = 0
				Case PlotKind.Triplicate
          sBarStruc.BarOrDot = _BarOrDot.Dot
					sBarStruc.ShowLine = 0
					sBarStruc.ShowConnectBetweenMeans = 1
					sBarStruc.Stack = 1
				Case PlotKind.DotPlot
          sBarStruc.BarOrDot = _BarOrDot.Dot
					sBarStruc.ShowLine = 0
					sBarStruc.ShowConnectBetweenMeans = 1
					sBarStruc.Stack = 1

			End Select

      LineRenderer.InitializeLine(_LineDirection.Vertical, Color.Black, sBarStruc.Border)

			LineRenderer.InitializeLine(_LineDirection.Vertical, Color.Blue, sBarStruc.Line)

			' Only a single-factor Triplicate or DotPlot uses a SingleBase source with yellow
			' symbols. Every other combination, including any factor count other than 1, uses
			' Multiple sources with red symbols.
			If FactorNum = 1 Then
				Select Case Charttype
          Case PlotKind.Triplicate, PlotKind.DotPlot
						sBarStruc.FillGroups.Initialize(_ObjectNumType.Group, _ObjectFormatSource.SingleBase, Color.Yellow, 0)
						sBarStruc.SymGroups.Initialize(0, _ObjectNumType.Group, _ObjectFormatSource.SingleBase, 0, Color.Yellow, 100, 0, 140, 80)
					Case Else
						sBarStruc.FillGroups.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Multiple, Color.Yellow, 0)
						sBarStruc.SymGroups.Initialize(0, _ObjectNumType.Group, _ObjectFormatSource.Multiple, 0, Color.Red, 100, 0, 140, 80)
				End Select
			Else
				sBarStruc.FillGroups.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Multiple, Color.Yellow, 0)
				sBarStruc.SymGroups.Initialize(0, _ObjectNumType.Group, _ObjectFormatSource.Multiple, 0, Color.Red, 100, 0, 140, 80)

			End If

		End Sub

		''' <summary>
		''' With EastWest, the labels on axes 0 and 1 are laid vertically and those on axes 2 and 3
		''' horizontally; with NorthSouth, the directions are swapped. Axis labels and reference
		''' labels are always changed together, and any other orientation value leaves them as they
		''' are.
		''' </summary>
		Friend Sub ApplyLayoutByOrientation()
			Select Case PD.Orientation
				Case _ChartOrientationType.EastWest
					Axis(0).Label.LayType = _LabelLayType.Vert
					Axis(1).Label.LayType = _LabelLayType.Vert
					Axis(3).Label.LayType = _LabelLayType.Hor
					Axis(2).Label.LayType = _LabelLayType.Hor

          Axis(0).Ref.Label.LayType = _LabelLayType.Vert
          Axis(1).Ref.Label.LayType = _LabelLayType.Vert
          Axis(3).Ref.Label.LayType = _LabelLayType.Hor
          Axis(2).Ref.Label.LayType = _LabelLayType.Hor

        Case _ChartOrientationType.NorthSouth
					Axis(0).Label.LayType = _LabelLayType.Hor
					Axis(1).Label.LayType = _LabelLayType.Hor
					Axis(3).Label.LayType = _LabelLayType.Vert
					Axis(2).Label.LayType = _LabelLayType.Vert
          Axis(0).Ref.Label.LayType = _LabelLayType.Hor
          Axis(1).Ref.Label.LayType = _LabelLayType.Hor
          Axis(3).Ref.Label.LayType = _LabelLayType.Vert
          Axis(2).Ref.Label.LayType = _LabelLayType.Vert
      End Select
		End Sub
	End Structure
End Module
End Namespace
