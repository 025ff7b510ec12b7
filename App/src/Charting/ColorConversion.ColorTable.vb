' Fills two lookup tables on Tolerances with fixed integer values, then copies per-item values and
' labels onto a panel's legend controls. InitializeColorTable writes rows 1 to 70 of
' LayoutConstants. Each of those rows pairs a group number with one or two values.
' ApplySymbolShapes writes rows 1 to 120 of ButtonTable as four 30-row blocks that differ only in
' the symbol shape read from SymbolTable2. UpdateLegendControls runs GetItemColors on each of ten
' items and sets matching swatch and caption controls, found by name, from the result.
Namespace Charting
Partial Module ColorConversion

	''' <summary>
	''' Every call overwrites the same rows, so running it twice leaves the table unchanged. The
	''' first argument groups the rows: row 1 uses -2, rows 2–30 use -3, rows 31–40 use -4, rows
	''' 41–50 use -5, rows 51–60 use -6 and rows 61–70 use 9999.
	''' </summary>
	Public Sub InitializeColorTable()

		' Row 1 passes only two arguments, so Initialize must have an overload or an optional
		' parameter that lets the last value be left out.
		Tolerances.LayoutConstants.Row1(1).Initialize(-2, -16777216)
		Tolerances.LayoutConstants.Row1(2).Initialize(-3, -10066330, -16777216)
		' Rows 3–10, 13–20 and 23–30 form chains in which a row's last value is the first value of
		' the row ten below. For example, row 3 ends with -131072, row 13 starts with it and ends
		' with -7602176, and row 23 starts with -7602176.
		Tolerances.LayoutConstants.Row1(3).Initialize(-3, -20047, -131072)
		Tolerances.LayoutConstants.Row1(4).Initialize(-3, -9807, -97536)
		Tolerances.LayoutConstants.Row1(5).Initialize(-3, -335, -4935168)
		Tolerances.LayoutConstants.Row1(6).Initialize(-3, -4522063, -14746112)
		Tolerances.LayoutConstants.Row1(7).Initialize(-3, -5113089, -16715778)
		Tolerances.LayoutConstants.Row1(8).Initialize(-3, -4673025, -15204098)
		Tolerances.LayoutConstants.Row1(9).Initialize(-3, -1986049, -6618882)
		Tolerances.LayoutConstants.Row1(10).Initialize(-3, -19981, -130857)
		Tolerances.LayoutConstants.Row1(11).Initialize(-3, -3355444, -10066330)
		Tolerances.LayoutConstants.Row1(12).Initialize(-3, -13421773, -16777216)
		Tolerances.LayoutConstants.Row1(13).Initialize(-3, -131072, -7602176)
		Tolerances.LayoutConstants.Row1(14).Initialize(-3, -97536, -7583744)
		Tolerances.LayoutConstants.Row1(15).Initialize(-3, -66816, -4935168)
		Tolerances.LayoutConstants.Row1(16).Initialize(-3, -14746112, -15692800)
		Tolerances.LayoutConstants.Row1(17).Initialize(-3, -16715778, -16743284)
		Tolerances.LayoutConstants.Row1(18).Initialize(-3, -15204098, -15925108)
		Tolerances.LayoutConstants.Row1(19).Initialize(-3, -6618882, -11140980)
		Tolerances.LayoutConstants.Row1(20).Initialize(-3, -130857, -7602057)
		Tolerances.LayoutConstants.Row1(21).Initialize(-3, -6710887, -13421773)
		Tolerances.LayoutConstants.Row1(22).Initialize(-3, -16777216, -16777216)
		Tolerances.LayoutConstants.Row1(23).Initialize(-3, -7602176, -16777216)
		Tolerances.LayoutConstants.Row1(24).Initialize(-3, -7583744, -16777216)
		Tolerances.LayoutConstants.Row1(25).Initialize(-3, -4935168, -16777216)
		Tolerances.LayoutConstants.Row1(26).Initialize(-3, -15692800, -16777216)
		Tolerances.LayoutConstants.Row1(27).Initialize(-3, -16743284, -16777216)
		Tolerances.LayoutConstants.Row1(28).Initialize(-3, -15925108, -16777216)
		Tolerances.LayoutConstants.Row1(29).Initialize(-3, -11140980, -16777216)
		Tolerances.LayoutConstants.Row1(30).Initialize(-3, -7602057, -16777216)
		' Rows 31–70 repeat one ten-row pattern under groups -4, -5, -6 and 9999. The second row
		' of each block copies row 22, and rows three to ten copy rows 13–20. Row 61 differs from
		' rows 31, 41 and 51 only in its last value, -10066330.
		Tolerances.LayoutConstants.Row1(31).Initialize(-4, -8421505, -13421773)
		Tolerances.LayoutConstants.Row1(32).Initialize(-4, -16777216, -16777216)
		Tolerances.LayoutConstants.Row1(33).Initialize(-4, -131072, -7602176)
		Tolerances.LayoutConstants.Row1(34).Initialize(-4, -97536, -7583744)
		Tolerances.LayoutConstants.Row1(35).Initialize(-4, -66816, -4935168)
		Tolerances.LayoutConstants.Row1(36).Initialize(-4, -14746112, -15692800)
		Tolerances.LayoutConstants.Row1(37).Initialize(-4, -16715778, -16743284)
		Tolerances.LayoutConstants.Row1(38).Initialize(-4, -15204098, -15925108)
		Tolerances.LayoutConstants.Row1(39).Initialize(-4, -6618882, -11140980)
		Tolerances.LayoutConstants.Row1(40).Initialize(-4, -130857, -7602057)
		Tolerances.LayoutConstants.Row1(41).Initialize(-5, -8421505, -13421773)
		Tolerances.LayoutConstants.Row1(42).Initialize(-5, -16777216, -16777216)
		Tolerances.LayoutConstants.Row1(43).Initialize(-5, -131072, -7602176)
		Tolerances.LayoutConstants.Row1(44).Initialize(-5, -97536, -7583744)
		Tolerances.LayoutConstants.Row1(45).Initialize(-5, -66816, -4935168)
		Tolerances.LayoutConstants.Row1(46).Initialize(-5, -14746112, -15692800)
		Tolerances.LayoutConstants.Row1(47).Initialize(-5, -16715778, -16743284)
		Tolerances.LayoutConstants.Row1(48).Initialize(-5, -15204098, -15925108)
		Tolerances.LayoutConstants.Row1(49).Initialize(-5, -6618882, -11140980)
		Tolerances.LayoutConstants.Row1(50).Initialize(-5, -130857, -7602057)
		Tolerances.LayoutConstants.Row1(51).Initialize(-6, -8421505, -13421773)
		Tolerances.LayoutConstants.Row1(52).Initialize(-6, -16777216, -16777216)
		Tolerances.LayoutConstants.Row1(53).Initialize(-6, -131072, -7602176)
		Tolerances.LayoutConstants.Row1(54).Initialize(-6, -97536, -7583744)
		Tolerances.LayoutConstants.Row1(55).Initialize(-6, -66816, -4935168)
		Tolerances.LayoutConstants.Row1(56).Initialize(-6, -14746112, -15692800)
		Tolerances.LayoutConstants.Row1(57).Initialize(-6, -16715778, -16743284)
		Tolerances.LayoutConstants.Row1(58).Initialize(-6, -15204098, -15925108)
		Tolerances.LayoutConstants.Row1(59).Initialize(-6, -6618882, -11140980)
		Tolerances.LayoutConstants.Row1(60).Initialize(-6, -130857, -7602057)
		Tolerances.LayoutConstants.Row1(61).Initialize(9999, -8421505, -10066330)
		Tolerances.LayoutConstants.Row1(62).Initialize(9999, -16777216, -16777216)
		Tolerances.LayoutConstants.Row1(63).Initialize(9999, -131072, -7602176)
		Tolerances.LayoutConstants.Row1(64).Initialize(9999, -97536, -7583744)
		Tolerances.LayoutConstants.Row1(65).Initialize(9999, -66816, -4935168)
		Tolerances.LayoutConstants.Row1(66).Initialize(9999, -14746112, -15692800)
		Tolerances.LayoutConstants.Row1(67).Initialize(9999, -16715778, -16743284)
		Tolerances.LayoutConstants.Row1(68).Initialize(9999, -15204098, -15925108)
		Tolerances.LayoutConstants.Row1(69).Initialize(9999, -6618882, -11140980)
		Tolerances.LayoutConstants.Row1(70).Initialize(9999, -130857, -7602057)

	End Sub

	''' <summary>
	''' Every block writes the same 30 value pairs. Those pairs equal the last two values of
	''' LayoutConstants rows 2–30, while row 1 of each block uses its own pair.
	''' </summary>
	Public Sub ApplySymbolShapes()

		' SymbolTable2.KeyCodes must accept indexes 1 to 4, and ButtonTable.Row1 must accept
		' indexes 1 to 120.
		For p As Int32 = 1 To 4

			' The shape is read once per block, so all 30 rows of a block share it.
			Dim sh As BRAVATRO.Enums._SymbolShapes = Tolerances.SymbolTable2.KeyCodes(p)
			' The offset places each block after the previous one: p=1 gives 0 and rows 1–30, p=2
			' gives 30 and rows 31–60, and p=4 gives 90 and rows 91–120. The step must equal the
			' block length, so adding a row to the block also means changing 30, or blocks would
			' overlap.
			Dim ccCount As Int32 = 30 * (p - 1)

			Tolerances.ButtonTable.Row1(1 + ccCount).Initialize(sh, -1, -6710887)
			Tolerances.ButtonTable.Row1(2 + ccCount).Initialize(sh, -10066330, -16777216)
			Tolerances.ButtonTable.Row1(3 + ccCount).Initialize(sh, -20047, -131072)
			Tolerances.ButtonTable.Row1(4 + ccCount).Initialize(sh, -9807, -97536)
			Tolerances.ButtonTable.Row1(5 + ccCount).Initialize(sh, -335, -4935168)
			Tolerances.ButtonTable.Row1(6 + ccCount).Initialize(sh, -4522063, -14746112)
			Tolerances.ButtonTable.Row1(7 + ccCount).Initialize(sh, -5113089, -16715778)
			Tolerances.ButtonTable.Row1(8 + ccCount).Initialize(sh, -4673025, -15204098)
			Tolerances.ButtonTable.Row1(9 + ccCount).Initialize(sh, -1986049, -6618882)
			Tolerances.ButtonTable.Row1(10 + ccCount).Initialize(sh, -19981, -130857)
			Tolerances.ButtonTable.Row1(11 + ccCount).Initialize(sh, -3355444, -10066330)
			Tolerances.ButtonTable.Row1(12 + ccCount).Initialize(sh, -13421773, -16777216)
			Tolerances.ButtonTable.Row1(13 + ccCount).Initialize(sh, -131072, -7602176)
			Tolerances.ButtonTable.Row1(14 + ccCount).Initialize(sh, -97536, -7583744)
			Tolerances.ButtonTable.Row1(15 + ccCount).Initialize(sh, -66816, -4935168)
			Tolerances.ButtonTable.Row1(16 + ccCount).Initialize(sh, -14746112, -15692800)
			Tolerances.ButtonTable.Row1(17 + ccCount).Initialize(sh, -16715778, -16743284)
			Tolerances.ButtonTable.Row1(18 + ccCount).Initialize(sh, -15204098, -15925108)
			Tolerances.ButtonTable.Row1(19 + ccCount).Initialize(sh, -6618882, -11140980)
			Tolerances.ButtonTable.Row1(20 + ccCount).Initialize(sh, -130857, -7602057)
			Tolerances.ButtonTable.Row1(21 + ccCount).Initialize(sh, -6710887, -13421773)
			Tolerances.ButtonTable.Row1(22 + ccCount).Initialize(sh, -16777216, -16777216)
			Tolerances.ButtonTable.Row1(23 + ccCount).Initialize(sh, -7602176, -16777216)
			Tolerances.ButtonTable.Row1(24 + ccCount).Initialize(sh, -7583744, -16777216)
			Tolerances.ButtonTable.Row1(25 + ccCount).Initialize(sh, -4935168, -16777216)
			Tolerances.ButtonTable.Row1(26 + ccCount).Initialize(sh, -15692800, -16777216)
			Tolerances.ButtonTable.Row1(27 + ccCount).Initialize(sh, -16743284, -16777216)
			Tolerances.ButtonTable.Row1(28 + ccCount).Initialize(sh, -15925108, -16777216)
			Tolerances.ButtonTable.Row1(29 + ccCount).Initialize(sh, -11140980, -16777216)
			Tolerances.ButtonTable.Row1(30 + ccCount).Initialize(sh, -7602057, -16777216)

		Next

	End Sub

	''' <summary>
	''' For each index g from 1 to 10, item g's value goes to swatch g and label g goes to caption
	''' g, so the two controls at the same index always describe the same item.
	''' </summary>
	Public Sub UpdateLegendControls(ByRef X As Int32, ByRef ICL As PlotData.ColorItem, ByRef PNL As BRAVATRO.PanelFrm)

		' X works as an in-progress flag for the caller. Nothing here catches exceptions, so if
		' any lookup or call in the loop throws, X is left at 1.
		X = 1

		' ICL.ItemColors, ICL.Labels and both control collections must accept indexes 1 to 10.
		For g As Int32 = 1 To 10

			' ColorCount is reset before GetItemColors receives the item, so nothing is carried over from
			' an earlier pass.
			ICL.ItemColors(g).ColorCount = Tolerances.UnsetValue
			' Both locals get fresh starting values on every pass, so GetItemColors starts from
			' the same inputs for every item.
			Dim Ic As Int32 = -1
			Dim colorValue As Int32 = Tolerances.UnsetValue

			GetItemColors(Ic, colorValue, ICL.ItemColors(g))

			' The collections are found by names taken from ResourceStrings on every pass and then
			' indexed late-bound through Object. A wrong name, a wrong index or a missing property
			' therefore shows up only at run time.
			Dim swatches As Object = PNL.Controls(ResourceStrings.GetString(532647))
			' ExtraValue is read only after GetItemColors has run, so it reflects whatever that call left
			' in the item. It is treated as an OLE colour value.
			CallByName(swatches(g), ResourceStrings.GetString(532579), CallType.Let, ColorTranslator.FromOle(ICL.ItemColors(g).ExtraValue))
			Dim captions As Object = PNL.Controls(ResourceStrings.GetString(532656))
			' CallByName with CallType.Let sets the property whose name comes from the resource
			' string, here to the item's label.
			CallByName(captions(g), ResourceStrings.GetString(318728), CallType.Let, ICL.Labels(g))

		Next

		' X only returns to 0 after all ten items have been written without error.
		X = 0

	End Sub

End Module
End Namespace
