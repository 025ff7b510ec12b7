' Builds the delimited text lines that describe panel buttons, one line per call, from the layout
' state kept in LayoutState. Each formatter follows the same path: ComputeSize yields a state
' value, Position (and sometimes Adjustment) may be advanced for the current Mode, the counter at
' Counters(Index) is incremented to number the line, fields are filled into a one-based string
' array and joined with the StringTable2 separator text, and all but FormatVertSpacer then pass
' the emitted kind to UpdateState. These are Structure members that change Position and
' Adjustment, so they must be called on the stored instance, not a copy. The order of calls
' decides the positions written. The plot builders at the end only route a plot kind through
' FormatButtonLine.
Imports BRAVATRO

Namespace Charting

Partial Module ButtonFactory

#Region "Public Structure LayoutState"

	Partial Public Structure LayoutState

#Region "Public Function FormatButtonLine() As String"

		''' <summary>
		''' Produces the line for a plot button: fields 1 to 10 are common, and the tail holds zero
		''' to four of the stored values, depending on the plot kind. When FlagIndexParam is
		''' positive, it also writes a menu label into MenuItemListParam.
		''' </summary>
		Public Function FormatButtonLine( _
			ByVal ButtonTypeParam As Enums._ButtonType, _
			ByVal FlagIndexParam As Integer, _
			ByRef MenuItemListParam() As String, _
			Optional ByVal StoredProcParam1 As Integer = 0, _
			Optional ByVal StoredProcParam2 As Integer = 0, _
			Optional ByVal StoredProcParam3 As Integer = 0, _
			Optional ByVal StoredProcParam4 As Integer = 1, _
			Optional ByVal StoredProcParam5 As Integer = 1, _
			Optional ByVal HelpTopicParam As Integer = 0, _
			Optional ByVal ScreenTipIdParam As Integer = 0, _
			Optional ByVal MouseoverFlagIndexParam As Integer = 0 _
		) As String
			Dim ButtonState As Integer
			Dim ReturnString As String
			' Default top for the button, derived from Position by Mode; it is used only when the
			' caller passes 0 as StoredProcParam2.
			Dim StoredProcParam6 As Integer
			Dim ii As Integer
			Dim MethodListString() As String

			' Calculate the Button State.
			ButtonState = ComputeSize( _
				ButtonTypeParam, _
				ScreenTipIdParam, _
				MouseoverFlagIndexParam, _
				0, _
				False _
			)

			' Worked example with Position = 40: Label3 gives 43, Medium gives 50, and
			' HeadingPanel first moves Position to 50 and then gives 53. The Medium group and Case
			' Else produce the same offset.
			Select Case Mode
				Case ButtonMode.HeadingPanel
					' HeadingPanel moves Position on every call here, even when TopHeld is set,
					' because this method never checks TopHeld.
					Position += 10
					StoredProcParam6 = Position + 3
				Case ButtonMode.Label3, _
					ButtonMode.CheckBox2, _
					ButtonMode.Caption, _
					ButtonMode.CheckBoxButton
					StoredProcParam6 = Position + 3
				Case ButtonMode.Medium, _
					ButtonMode.Divider, _
					ButtonMode.Extended, _
					ButtonMode.Button3, _
					ButtonMode.Lattice, _
					ButtonMode.VertSpacer
					StoredProcParam6 = Position + 10
				Case Else
					StoredProcParam6 = Position + 10
			End Select
			' A zero help topic is replaced by a fixed default, so field 8 is never 0.
			If (HelpTopicParam = 0) Then
				HelpTopicParam = 1423
			End If

			' The counter is incremented before it is read, so field 1 carries the new count and
			' successive lines from one Index get increasing numbers.
			Counters(Index).UseCount += 1

			Dim ListLength As Integer = 11
			' ReDim to 11 gives indexes 0 to 11; index 0 is never filled or joined, so fields are
			' numbered from 1.
			ReDim MethodListString(ListLength)
			MethodListString(1) = CStr(Counters(Index).UseCount)
			MethodListString(2) = CStr(ButtonTypeParam)
			MethodListString(3) = CStr(Index - 1)
			MethodListString(4) = CStr(ButtonState)
			' A nonzero caller top overrides the Position-derived value; a caller cannot request a
			' top of 0.
			MethodListString(5) = CStr(IIf(StoredProcParam2 = 0, StoredProcParam6, StoredProcParam2))
			MethodListString(6) = StringTable2.GetText(5766)
			MethodListString(7) = StringTable2.GetText(5766)
			MethodListString(8) = HelpTopicParam.ToString()
			MethodListString(9) = StringTable2.GetText(46860)
			MethodListString(10) = CStr(FlagIndexParam)

			' The kind of plot decides how many trailing fields follow field 10 and which stored
			' values they carry. StoredProcParam2 never appears here because it already went into
			' field 5.
			Select Case ButtonTypeParam

				Case Enums._ButtonType.ButtonScatterPlot_46, _
					Enums._ButtonType.ButtonScatterPlot3D_52, _
					Enums._ButtonType.ButtonScatterPlotError_54, _
					Enums._ButtonType.ButtonDemingRegPlot_58, _
					Enums._ButtonType.ButtonBlandAltman_59
					ListLength = 14
					' Preserve keeps fields 1 to 10. The array grows to 14, so the scatter-type
					' line has four trailing values: sub type, then the third, fourth and fifth
					' stored values.
					ReDim Preserve MethodListString(ListLength)
					MethodListString(11) = StoredProcParam1.ToString()
					MethodListString(12) = StoredProcParam3.ToString()
					MethodListString(13) = StoredProcParam4.ToString()
					MethodListString(14) = StoredProcParam5.ToString()

				Case Enums._ButtonType.ButtonHistogram_47, _
					Enums._ButtonType.ButtonSurfacePlot3D_53, _
					Enums._ButtonType.Button3DBarChart1_56, _
					Enums._ButtonType.Button3DBarChart2_57, _
					Enums._ButtonType.ButtonBarChart1_71, _
					Enums._ButtonType.ButtonBarChart2_72, _
					Enums._ButtonType.ButtonContourPlot_78, _
					Enums._ButtonType.ButtonLinePlot_79, _
					Enums._ButtonType.ButtonForestPlot_84, _
					Enums._ButtonType.ButtonQCPlot_85, _
					Enums._ButtonType.ButtonMosaicPlot_86
					' Field 11 already exists at the initial size, so this group needs no resize
					' and carries only the sub type.
					MethodListString(11) = StoredProcParam1.ToString()

				Case Enums._ButtonType.ButtonProbPlot_60, _
					Enums._ButtonType.ButtonCFPlot_94
					' Probability-type lines carry two trailing values: the sub type and the third
					' stored value.
					ListLength = 12
					ReDim Preserve MethodListString(ListLength)
					MethodListString(11) = StoredProcParam1.ToString()
					MethodListString(12) = StoredProcParam3.ToString()

				Case Enums._ButtonType.ButtonSpreadSheet_48, _
					Enums._ButtonType.ButtonScatterPlotGS_50, _
					Enums._ButtonType.Line_51, _
					Enums._ButtonType.ButtonLevelPlot_55, _
					Enums._ButtonType.ButtonBoxPlot1_61, _
					Enums._ButtonType.ButtonDensityPlot1_63, _
					Enums._ButtonType.ButtonDensityPlot2_64, _
					Enums._ButtonType.ButtonDotPlot1_65, _
					Enums._ButtonType.ButtonDotPlot2_66, _
					Enums._ButtonType.ButtonErrorBarPlot1_67, _
					Enums._ButtonType.ButtonErrorBarPlot2_68, _
					Enums._ButtonType.ButtonPercentilePlot1_69, _
					Enums._ButtonType.ButtonPercentilePlot2_70, _
					Enums._ButtonType.ButtonParetoChart_73, _
					Enums._ButtonType.ButtonParallelCoordinateChart_75, _
					Enums._ButtonType.ButtonStatisticLineChart_76, _
					Enums._ButtonType.ButtonPieChart_77, _
					Enums._ButtonType.ButtonRosePlot_80, _
					Enums._ButtonType.ButtonHistogram2_82, _
					Enums._ButtonType.ButtonDendrogram_83, _
					Enums._ButtonType.ButtonErrorBarPlot3_87, _
					Enums._ButtonType.ButtonRegressionSerial_89, _
					Enums._ButtonType.ButtonScatterPlotMR_90, _
					Enums._ButtonType.ButtonWireFramePlot_91, _
					Enums._ButtonType.ButtonControlChart_92, _
					Enums._ButtonType.ButtonGScorePlot_93
					' The empty field 11 is still joined, so these lines end with a separator
					' followed by nothing.
					MethodListString(11) = ""
				Case Else
					MethodListString(11) = ""
			End Select

			' Return the next line of code with proper parameters.
			For ii = 1 To ListLength
				' The separator goes between fields only. The IIf leaves it off after the last
				' field, so N fields give N-1 separators.
				ReturnString += MethodListString(ii) + IIf(ii < ListLength, _
					StringTable2.GetText(76844), "")
			Next ii

			' Update the layout state.
			UpdateState( _
				ButtonMode.Button3, _
				Mode, _
				Dirty, _
				MouseoverFlagIndexParam, _
				Highlight _
			)

			' Store the corresponding MenuItemText.
			If (FlagIndexParam > 0) Then
				' FlagIndexParam must be within the bounds of MenuItemListParam. The label
				' position is field 5 plus the numeric value of field 6, minus 24, so that text
				' must convert with CInt. For example, top 43 and a field 6 of n give n + 19.
				MenuItemListParam(FlagIndexParam) = _
					PositionLabel( _
						CInt(MethodListString(5)) + _
						CInt(MethodListString(6)) - _
						24 _
					)
			End If

			Return(ReturnString)
		End Function

#End Region

#Region "Public Function FormatActionCommand() As String"

		''' <summary>
		''' Produces the line for an action button with a fixed button type. Field 5 is the caller's
		''' top or Position + 3. Fields 6 and 7 are the raw second and third stored values, and the
		''' caption is the last filled field.
		''' </summary>
		Public Function FormatActionCommand( _
			ByVal Caption As String, _
			ByVal ScreenTipId As Integer, _
			Optional ByVal StoredProcParam1 As Integer = 0, _
			Optional ByVal StoredProcParam2 As Integer = 0, _
			Optional ByVal StoredProcParam3 As Integer = 0, _
			Optional ByVal FlagIdParam As Integer = 0, _
			Optional ByVal MouseoverFlagIdParam As Integer = 0 _
		) As String
			Dim ButtonState As Integer
			Dim ii As Integer
			Dim MethodListString() As String

			' Calculate the Button State.
			ButtonState = ComputeSize( _
				BRAVATRO.Enums._ButtonType.ButtonAction_97, _
				FlagIdParam, _
				MouseoverFlagIdParam, _
				StoredProcParam2, _
				False _
			)

			' Alter Position and Adjustment for the current mode.
			If (Not TopHeld) Then
				' Unlike FormatButtonLine, this step is skipped while TopHeld is set. Medium mode
				' both advances Position by 7 and lowers Adjustment by 10, so repeated Medium
				' calls drift both values.
				Select Case Mode
					Case ButtonMode.HeadingPanel
						Position += 10
					Case ButtonMode.Medium
						Position += 7
						Adjustment -= 10
				End Select
			End If

			Counters(Index).UseCount += 1

			Dim ListLength As Integer = 11
			ReDim MethodListString(ListLength)
			MethodListString(1) = CStr(Counters(Index).UseCount)
			MethodListString(2) = CStr(BRAVATRO.Enums._ButtonType.ButtonAction_97)
			MethodListString(3) = CStr(Index - 1)
			MethodListString(4) = CStr(ButtonState)
			' Position is read after the Mode adjustment above. In HeadingPanel mode with Position
			' 40 and no top, the field is 53.
			MethodListString(5) = CStr(IIf(StoredProcParam1 = 0, Position + 3, StoredProcParam1))
			' StoredProcParam2 is also passed to ComputeSize, so it affects both field 4 and field
			' 6.
			MethodListString(6) = CStr(StoredProcParam2)
			MethodListString(7) = CStr(StoredProcParam3)
			MethodListString(8) = CStr(ScreenTipId)
			MethodListString(9) = StringTable2.GetText(5584)
			' Field 11 is never assigned, so the joined line ends with a separator and an empty
			' final field.
			MethodListString(10) = Caption

			' Return the next line of code with proper parameters.
			For ii = 1 To ListLength
				' The result builds up in the function's own name, which starts empty, and is
				' returned implicitly at End Function.
				FormatActionCommand += MethodListString(ii) + IIf(ii < ListLength, _
					StringTable2.GetText(76844), "")
			Next ii

			' Update the layout state.
			UpdateState( _
				ButtonMode.Action2, _
				Mode, _
				Dirty, _
				FlagIdParam, _
				Highlight _
			)
		End Function

#End Region

#Region "Private Function FormatEntryLine() As String"

		''' <summary>
		''' Produces the line for an entry-type element. ButtonTypeParam is mapped to a ButtonMode
		''' both for the DateTimeBox check and for UpdateState. The line has 14 fields, or 13 when
		''' field 10 is dropped.
		''' </summary>
		Private Function FormatEntryLine( _
			ByVal ButtonTypeParam As Enums._ButtonType, _
			ByVal StartCell As String, _
			ByVal ColumnCount As Integer, _
			ByVal GroupColumnCount As Integer, _
			ByVal GroupVariableCount As Integer, _
			Optional ByVal Caption As String = "", _
			Optional ByVal FlagIdParam As Integer = 0, _
			Optional ByVal MouseoverFlagIdParam As Integer = 0, _
			Optional ByVal HelpTopicId As Integer = 0, _
			Optional ByVal ReorderData As Integer = 0, _
			Optional ByVal SubsetData As Integer = 0, _
			Optional ByVal ActionCode As Integer = 0, _
			Optional ByVal MenuButtonState As Integer = 0, _
			Optional ByVal FlagId2 As Integer = 0 _
		) As String

			Dim ii As Integer
			' The mapped mode, not the raw button type, is what UpdateState receives at the end.
			Dim ButtonType As ButtonMode = MapElementKind(ButtonTypeParam)
			Dim MethodListString() As String
			Dim ListLength As Integer
			Dim ReturnString As String
			Dim ButtonState As Integer

			' Calculate the Button State.
			ButtonState = ComputeSize( _
				ButtonTypeParam, _
				SubsetData, _
				ActionCode, _
				ReorderData, _
				False _
			)

			' Alter Position and Adjustment for the current mode.
			If (Not TopHeld) Then
				Select Case Mode
					Case ButtonMode.HeadingPanel
						Position += 10
					Case ButtonMode.Medium
						Position += 7
						Adjustment -= 10
				End Select
			End If

			' Increment the UniqueId.
			Counters(Index).UseCount += 1

			ListLength = 14
			ReDim MethodListString(ListLength)
			MethodListString(1) = CStr(Counters(Index).UseCount)
			MethodListString(2) = CStr(ButtonTypeParam)
			MethodListString(3) = CStr(Index - 1)
			MethodListString(4) = CStr(ButtonState)
			' Field 5 is a compound value: left and top joined by a second StringTable2 text. The
			' mouseover parameter overrides Position and the help topic parameter overrides
			' Adjustment, each only when nonzero.
			MethodListString(5) = CStr(IIf( _
				MouseoverFlagIdParam = 0, _
				Position, _
				MouseoverFlagIdParam _
			)) + StringTable2.GetText(50052) + CStr(IIf( _
				HelpTopicId = 0, _
				Adjustment, _
				HelpTopicId _
			))
			MethodListString(6) = CStr(ReorderData)
			' A zero FlagIdParam falls back to DefaultSpacing.
			MethodListString(7) = CStr(IIf( _
				FlagIdParam = 0, _
				DefaultSpacing, _
				FlagIdParam _
			))
			' Field 8 is GroupVariableCount, field 9 ColumnCount and field 10 GroupColumnCount;
			' FormatPlainLine uses a different order for its fields 8 to 10.
			MethodListString(8) = GroupVariableCount.ToString()
			MethodListString(9) = ColumnCount.ToString()
			MethodListString(10) = GroupColumnCount.ToString()
			MethodListString(11) = StartCell
			MethodListString(12) = Caption
			MethodListString(13) = MenuButtonState.ToString()
			MethodListString(14) = FlagId2.ToString()

			' Return the next line of code with proper parameters.
			For ii = 1 To ListLength
				' For DateTimeBox elements, field 10 is skipped entirely. Field 9 still receives
				' its separator because ii is below ListLength, so the remaining fields simply
				' shift up one place.
				If ((ii <> 10) OrElse (ButtonType <> ButtonMode.DateTimeBox)) Then
					ReturnString += MethodListString(ii) + IIf(ii < ListLength, _
						StringTable2.GetText(76844), _
						"" _
					)
				End If
			Next ii

			' Update the layout state.
			UpdateState( _
				ButtonType, _
				Mode, _
				Dirty, _
				SubsetData, _
				Highlight _
			)

			Return ReturnString
		End Function

#End Region

#Region "Private Function FormatPlainLine() As String"

		''' <summary>
		''' Produces the line for a plain range element. It matches FormatEntryLine except that it
		''' takes an end cell instead of a group variable count and never drops a field, so it
		''' always emits 14 fields.
		''' </summary>
		Private Function FormatPlainLine( _
			ByVal ButtonTypeParam As Enums._ButtonType, _
			ByVal StartCell As String, _
			ByVal EndCell As String, _
			ByVal ColumnCount As Integer, _
			ByVal GroupColumnCount As Integer, _
			Optional ByVal Caption As String = "", _
			Optional ByVal FlagIdParam As Integer = 0, _
			Optional ByVal MouseoverFlagIdParam As Integer = 0, _
			Optional ByVal HelpTopicId As Integer = 0, _
			Optional ByVal ReorderData As Integer = 0, _
			Optional ByVal SubsetData As Integer = 0, _
			Optional ByVal ActionCode As Integer = 0, _
			Optional ByVal MenuButtonState As Integer = 0, _
			Optional ByVal FlagId2 As Integer = 0 _
		) As String

			Dim ii As Integer
			Dim ButtonType As ButtonMode = MapElementKind(ButtonTypeParam)
			Dim MethodListString() As String
			Dim ListLength As Integer
			Dim ReturnString As String
			Dim ButtonState As Integer

			' Calculate the Button State.
			ButtonState = ComputeSize( _
				ButtonTypeParam, _
				SubsetData, _
				ActionCode, _
				ReorderData, _
				False _
			)

			' Alter Position and Adjustment for the current mode.
			If (Not TopHeld) Then
				Select Case Mode
					Case ButtonMode.HeadingPanel
						Position += 10
					Case ButtonMode.Medium
						Position += 7
						Adjustment -= 10
				End Select
			End If

			' Increment the UniqueId.
			Counters(Index).UseCount += 1

			ListLength = 14
			ReDim MethodListString(ListLength)
			MethodListString(1) = CStr(Counters(Index).UseCount)
			MethodListString(2) = CStr(ButtonTypeParam)
			MethodListString(3) = CStr(Index - 1)
			MethodListString(4) = CStr(ButtonState)
			MethodListString(5) = CStr(IIf( _
				MouseoverFlagIdParam = 0, _
				Position, _
				MouseoverFlagIdParam _
			)) + StringTable2.GetText(50052) + CStr(IIf( _
				HelpTopicId = 0, _
				Adjustment, _
				HelpTopicId _
			))
			MethodListString(6) = CStr(ReorderData)
			MethodListString(7) = CStr(IIf( _
				FlagIdParam = 0, _
				DefaultSpacing, _
				FlagIdParam _
			))
			' Field 8 is GroupColumnCount, field 9 EndCell and field 10 ColumnCount; this differs
			' from FormatEntryLine, so the reader of the line must know which formatter produced
			' it.
			MethodListString(8) = GroupColumnCount.ToString()
			MethodListString(9) = EndCell.ToString()
			MethodListString(10) = ColumnCount.ToString()
			MethodListString(11) = StartCell
			MethodListString(12) = Caption
			MethodListString(13) = MenuButtonState.ToString()
			MethodListString(14) = FlagId2.ToString()

			' Return the next line of code with proper parameters.
			For ii = 1 To ListLength
				' Every field is joined here, with no DateTimeBox exception.
				ReturnString += MethodListString(ii) + IIf(ii < ListLength, _
					StringTable2.GetText(76844), _
					"" _
				)
			Next ii

			' Update the layout state.
			UpdateState( _
				ButtonType, _
				Mode, _
				Dirty, _
				SubsetData, _
				Highlight _
			)

			Return ReturnString
		End Function

#End Region

#Region "Public Function FormatVertSpacer() As String"

		''' <summary>
		''' Produces the line for a vertical spacer. It neither checks TopHeld nor moves Position or
		''' Adjustment, and it does not call UpdateState, so only the use counter changes.
		''' </summary>
		Public Function FormatVertSpacer( _
			ByVal VertSpacer As Integer _
		) As String
			Dim ButtonCount As Integer
			Dim ButtonPosition As Integer
			Dim ReturnString As String
			Dim ButtonState As Integer
			Dim ii As Integer
			Dim MethodListMSpec() As String

			' Set VB variables.
			ButtonCount = 10
			' Field 4 is taken from IntegerDigits plus 5 rather than from the ComputeSize result.
			ButtonPosition = IntegerDigits

			' Calculate the Button State.
			ButtonState = ComputeSize( _
				BRAVATRO.Enums._ButtonType.VertSpacer_28, _
				0, _
				VertSpacer, _
				0, _
				False _
			)

			' Increment the UniqueId.
			Counters(Index).UseCount += 1

			ReDim MethodListMSpec(ButtonCount)

			MethodListMSpec(1) = CStr(Counters(Index).UseCount)
			MethodListMSpec(2) = CStr(BRAVATRO.Enums._ButtonType.VertSpacer_28)
			MethodListMSpec(3) = CStr(Index - 1)
			MethodListMSpec(4) = CStr(ButtonPosition + 5)
			' Position is written without any offset, and the spacer size goes unchanged into
			' field 6.
			MethodListMSpec(5) = CStr(Position)
			MethodListMSpec(6) = CStr(VertSpacer)
			MethodListMSpec(7) = StringTable2.GetText(5897)
			MethodListMSpec(8) = StringTable2.GetText(5584)
			MethodListMSpec(9) = StringTable2.GetText(28068)
			MethodListMSpec(10) = StringTable2.GetText(1227704)

			' Return the next line of code with proper parameters.
			For ii = 1 To ButtonCount
				ReturnString += MethodListMSpec(ii) + IIf(ii < ButtonCount, _
					StringTable2.GetText(76844), _
					"" _
				)
			Next ii

			Return ReturnString
		End Function

#End Region

#Region "Public Function FormatLineCommand() As String"

		''' <summary>
		''' Produces the line for a divider line. All parameters are optional; with every one left
		''' at 0, the line uses Position for field 5 and a fixed default for field 7.
		''' </summary>
		Public Function FormatLineCommand( _
			Optional ByVal HelpTopicId As Integer = 0, _
			Optional ByVal ScreenTipId As Integer = 0, _
			Optional ByVal MouseoverFlagIdParam As Integer = 0, _
			Optional ByVal MenuButtonState As Integer = 0 _
		) As String
			Dim ii As Integer
			Dim MethodListMSpec() As String
			Dim ButtonCount As Integer

			Dim xReturn As String

			' Calculate the Button State of this item.
			Dim ButtonState As Integer = ComputeSize(BRAVATRO.Enums._ButtonType.Line_51, _
				MouseoverFlagIdParam, MenuButtonState, 0, False)


			' This is the same TopHeld-guarded adjustment as the action and entry formatters,
			' applied before Position is read into field 5.
			If (Not TopHeld) Then
				Select Case Mode
					Case ButtonMode.HeadingPanel
						Position += 10
					Case ButtonMode.Medium
						Position += 7
						Adjustment -= 10
				End Select
			End If
			' Increment the UniqueId.
			Counters(Index).UseCount += 1

			' Set VB variables.
			ButtonCount = 10
			ReDim MethodListMSpec(ButtonCount)

			MethodListMSpec(1) = CStr(Counters(Index).UseCount)
			MethodListMSpec(2) = CStr(BRAVATRO.Enums._ButtonType.Line_51)
			MethodListMSpec(3) = CStr(Index - 1)
			MethodListMSpec(4) = CStr(ButtonState)
			' A nonzero ScreenTipId replaces Position as the field 5 value; field 6 is always 0.
			MethodListMSpec(5) = CStr(IIf(ScreenTipId = 0, Position, ScreenTipId))
			MethodListMSpec(6) = CStr(0)
			' A zero HelpTopicId falls back to a fixed default, so field 7 is never 0.
			MethodListMSpec(7) = CStr(IIf(HelpTopicId = 0, 595, HelpTopicId))
			MethodListMSpec(8) = StringTable2.GetText(15024)
			MethodListMSpec(9) = StringTable2.GetText(5584)
			MethodListMSpec(10) = StringTable2.GetText(510442)

			' Return the next line of code with proper parameters.
			For ii = 1 To ButtonCount
				xReturn += MethodListMSpec(ii) + IIf(ii < ButtonCount, _
					StringTable2.GetText(76844), "")
			Next ii

			' Update the layout state.
			UpdateState( _
				ButtonMode.Line2, _
				Mode, _
				Dirty, _
				MouseoverFlagIdParam, _
				Highlight _
			)

			Return xReturn

		End Function

#End Region

#Region "The plot buttons"

		' The plot buttons of a panel: each builds the button line of its plot kind through
		' FormatButtonLine, with the plot's sub type as the first stored value (the panel reads it
		' back as the record's PlotSubType when the button opens its plot dialog), an optional top
		' (0 keeps the layout position) and the stored values that follow; flagIndex is the slot
		' that receives the plot's menu text.
		Public Function BuildScatterPlot(ByVal subType As Enums._PlotSubType, ByVal flagIndex As Integer, ByRef items() As String, Optional ByVal top As Integer = 0, Optional ByVal third As Integer = 0, Optional ByVal fourth As Integer = 1, Optional ByVal fifth As Integer = 1) As String
			Return FormatButtonLine(Enums._ButtonType.ButtonScatterPlot_46, flagIndex, items, subType, top, third, fourth, fifth)
		End Function

		''' <summary>
		''' The histogram type is in FormatButtonLine's single-trailing-value group, so only the sub
		''' type and the top reach the line.
		''' </summary>
		Public Function BuildHistogram(ByVal subType As Enums._HistoPlotSubType, ByVal flagIndex As Integer, ByRef items() As String, Optional ByVal top As Integer = 0) As String
			Return FormatButtonLine(Enums._ButtonType.ButtonHistogram_47, flagIndex, items, subType, top)
		End Function

		Public Function BuildProbabilityPlot(ByVal subType As Enums._ProbPlotSubType, ByVal flagIndex As Integer, ByRef items() As String, Optional ByVal top As Integer = 0, Optional ByVal third As Integer = 0) As String
			' The third value lands in field 12 of the probability-type line.
			Return FormatButtonLine(Enums._ButtonType.ButtonProbPlot_60, flagIndex, items, subType, top, third)
		End Function

		Public Function BuildForestPlotButtons(ByVal subType As Enums._ForestSubType, ByVal flagIndex As Integer, ByRef items() As String, Optional ByVal top As Integer = 0) As String
			Return FormatButtonLine(Enums._ButtonType.ButtonForestPlot_84, flagIndex, items, subType, top)
		End Function

		Public Function BuildContourPlot(ByVal subType As Enums._ContourSubType, ByVal flagIndex As Integer, ByRef items() As String, Optional ByVal top As Integer = 0) As String
			Return FormatButtonLine(Enums._ButtonType.ButtonContourPlot_78, flagIndex, items, subType, top)
		End Function

		' The survival plot button is the line-plot button (it opens KaplanMeierFrm).
		Public Function BuildKMPlot(ByVal kind As KMPlotHelpers.PlotKind, ByVal flagIndex As Integer, ByRef items() As String, Optional ByVal top As Integer = 0) As String
			' The PlotKind value is passed as the first stored value, and the line-plot type is in
			' the single-trailing-value group, so only the kind and the top are written.
			Return FormatButtonLine(Enums._ButtonType.ButtonLinePlot_79, flagIndex, items, kind, top)
		End Function

#End Region

	End Structure

#End Region

End Module
End Namespace
