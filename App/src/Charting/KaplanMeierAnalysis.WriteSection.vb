' Renders one table of a grouped survival-analysis report, with the integer pt choosing which of
' twelve tables to emit. Each branch reads precomputed results from so and the per-row array r,
' formats them with FormatHelpers and the format strings held in so, and writes rows through
' ReportPrinter.WriteCell. Most branches follow the same pattern: append a note to pf's notes box,
' set ReportSettings.LayoutSettings.ReportStyle, set tab stops, then loop over rows. During that
' loop the page header is re-emitted whenever the local flag odg is 0, and odg is cleared once
' LayoutSettings.CurrentCount reaches MaxCount. Each branch ends with Commit. Loops over groups
' follow the order in so.GOrder, and many branches shift their columns by one depending on whether
' there is one group or several.
Imports BRAVATRO
Namespace Charting
Partial Module KaplanMeierAnalysis
	''' <summary>
	''' pt values 0 to 11 select a table, and any other value only sets head.FirstSectionTitle.
	''' Cases 1 and 7 print only the group whose number is in so.GroupCount. Cases 4, 5 and 6 assign
	''' so.GroupCount to each group they visit, leaving it at the last group in so.GOrder, so the
	''' order in which callers run sections decides which group cases 1 and 7 show. Several branches
	''' return without writing when their row count is zero or above ReportSettings.MaxRows, or when
	''' there is only one group.
	''' </summary>
	Public Sub WriteSection(ByRef pt As Integer, ByRef so As ChartDataModule.KMType, ByRef r As ChartDataModule.KMRowType(), ByRef s As String(), ByRef body As PlotData.RulerType(), ByRef head As PlotData.HeType, ByRef pf As PanelFrm)
		' Set on every call, before any branch can exit early.
		head.FirstSectionTitle = 1
		' odg is the header flag used by every looping branch: 0 means the next row must be
		' preceded by a fresh title and column-heading block, and 1 means the current block still
		' applies.
		Dim gn, gf, strat, gord, g, f, t, t1, tlen, pg, rowNum, other, odg, ngpg, ods As Integer
		Dim maxt, tc, sesc, ci, mint, crit, cv, tsum, atRisk, degFree, pValue As Double
		Dim v() As Object
		Dim title, p1 As String
		Dim z1(), z2(), z3(), z4(), z5() As String

		Select Case pt
			Case 0
				' Unlike the per-row tables below, this branch uses a fixed ReportStyle rather
				' than one derived from a row count.
				ReportSettings.LayoutSettings.ReportStyle = 10
				Call RichTextHelper.AppendNote(pf.RichTextBox_Notes, StringTable2.GetText(592906))

				odg = 0
				For strat = 1 To so.NumGroups
					If odg = 0 Then
						head.TitleRuler = body(5)
						Call ReportPrinter.PrintReport(head)
						Call ReportPrinter.ApplyTabsToSelection(body(1), head)
						Call ReportPrinter.SetPosition(head, 1, 1)
						Call ReportPrinter.WriteTitle(StringTable2.GetText(592906), 0, head)
						Call ReportPrinter.SetPosition(head, 1, 1)
						' With several groups, other = 1 shifts every value one slot right so that
						' v(1) holds the group label. With one group, other = 0 puts the label in
						' v(0), which is never passed to WriteCell, so only five columns are
						' written and the label is dropped.
						If so.NumGroups > 1 Then
							Call ReportPrinter.SetTabStops(body(8), 7, 0.5, 1.65, 2.75, 3.75, 4.75, 5.75, 6.5, 0, 0, 1, 1, 1, 1, 1)
							Call ReportPrinter.ApplyTabsToSelection(body(8), head)
							other = 1
							Call ReportPrinter.WriteCell(StringTable2.GetText(111116), 0, StringTable2.GetText(290665), 0, StringTable2.GetText(565494), 0, StringTable2.GetText(527147), 0, StringTable2.GetText(81886), 0, StringTable2.GetText(81901), 0, head)
						Else
							Call ReportPrinter.SetTabStops(body(8), 7, 0.5, 2.0, 3.0, 4.0, 5.0, 6.0, 6.5, 0, 1, 1, 1, 1, 1, 1)
							Call ReportPrinter.ApplyTabsToSelection(body(8), head)
							other = 0
							Call ReportPrinter.WriteCell(StringTable2.GetText(290665), 0, StringTable2.GetText(565494), 0, StringTable2.GetText(527147), 0, StringTable2.GetText(81886), 0, StringTable2.GetText(81901), 0, head)
						End If
						Call ReportPrinter.SetPosition(head, 0, 0)
						odg = 1
					End If

					' Each group produces three rows. tlen 0 reads the Fail counters, tlen 1 reads
					' the Censor counters, and the last row adds the two together and uses the
					' overall TMin and TMax. For example, 3 fail rows and 2 censor rows give a
					' total of 5.
					For tlen = 0 To 2
						gn = so.GOrder(strat)
						With so.KMGroups(gn)
						v = New Object(6) {}
						v(other) = so.GroupLabels(gn)
						Select Case tlen
							Case 0
								v(other + 1) = StringTable2.GetText(755185)
								v(other + 2) = .NumRowsFail
								v(other + 3) = .SumRowsFail
								' A time cell is left empty when the stored value has the
								' magnitude 1.7E+308, the same magnitude case 5 uses as its
								' not-found initialiser.
								If Math.Abs(.TMinFail) <> Math.Abs(-1.7E+308) Then
									v(other + 4) = .TMinFail
								End If
								If Math.Abs(.TMaxFail) <> Math.Abs(-1.7E+308) Then
									v(other + 5) = .TMaxFail
								End If
							Case 1
								v(other + 1) = StringTable2.GetText(755198)
								v(other + 2) = .NumRowsCensor
								v(other + 3) = .SumRowsCensor
								If Math.Abs(.TMinCensor) <> Math.Abs(-1.7E+308) Then
									v(other + 4) = .TMinCensor
								End If
								If Math.Abs(.TMaxCensor) <> Math.Abs(-1.7E+308) Then
									v(other + 5) = .TMaxCensor
								End If
							Case Else
								v(other + 1) = StringTable2.GetText(505461)
								v(other + 2) = .NumRowsFail + .NumRowsCensor
								v(other + 3) = .SumRowsCensor + .SumRowsFail
								If Math.Abs(.TMin) <> Math.Abs(-1.7E+308) Then v(other + 4) = .TMin
								If Math.Abs(.TMax) <> Math.Abs(-1.7E+308) Then v(other + 5) = .TMax
						End Select
						Call ReportPrinter.WriteCell(v(1), 0, v(2), 0, v(3), so.DoubleFlag, v(4), so.DoubleFlag, v(5), so.DoubleFlag, v(6), so.DoubleFlag, head)
						End With
					Next
					' The check keeps two lines of headroom below MaxCount, while each group
					' writes three rows. Near the limit odg is cleared, so the next group opens
					' under a new header; otherwise the group's rows are committed immediately.
					If (ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount - 2) Then
						odg = 0
					Else
						Call ReportPrinter.Commit(head)
					End If
				Next strat
				' Covers the last group when the loop cleared odg instead of committing.
				Call ReportPrinter.Commit(head)

			Case 1
				gn = so.GroupCount
				' The group number comes from so.GroupCount, not from so.GOrder, so only one group
				' is listed per call.
				If (so.KMGroups(gn).N = 0) Or (so.KMGroups(gn).N > ReportSettings.MaxRows) Then Exit Sub
				Call RichTextHelper.AppendNote(pf.RichTextBox_Notes, StringTable2.GetText(973440))
				' The style grows with the group's row count; for example, a group of 20 rows
				' gives 24.
				ReportSettings.LayoutSettings.ReportStyle = 4 + so.KMGroups(gn).N
				odg = 0

				' cv is a running total of .Count over this group's Censor = 1 rows, printed in
				' the last column.
				cv = 0
				Call ReportPrinter.SetTabStopsWide(body(4), 8, 0.5, 1.8, 2.8, 3.8, 4.8, 5.4, 5.9, 6.5, 0, 1, 1, 1, 1, 1, 1, 1)
				' Walks all so.N rows of r and keeps those whose GroupNum equals gn; rows of other
				' groups produce no output.
				For gord = 1 To so.N
					With r(gord)
					If .GroupNum = gn Then
						If odg = 0 Then
							head.TitleRuler = body(5)
							Call ReportPrinter.PrintReport(head)
							Call AppHelpers.Tick()
							Call ReportPrinter.ApplyTabsToSelection(body(1), head)
							Call ReportPrinter.SetPosition(head, 1, 1)
							' With one group the title is a single fixed text; otherwise the title
							' is built from so.GroupName and the group's label.
							If so.NumGroups = 1 Then
								Call ReportPrinter.WriteTitle(StringTable2.GetText(771389), 0, head)
							Else
								Call ReportPrinter.WriteTitle(StringTable2.GetText(973531) & so.GroupName & StringTable2.GetText(519221) & so.GroupLabels(gn), 0, head)
							End If
							Call ReportPrinter.ApplyTabsToSelection(body(4), head)
							v = New Object(8) {}
							Call ReportPrinter.WriteCell("", 0, StringTable2.GetText(528267), 0, StringTable2.GetText(127550), 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, "", 0, "", 0, "", 0, head)
							Call ReportPrinter.WriteCell(StringTable2.GetText(973604), 0, StringTable2.GetText(350280), 0, StringTable2.GetText(267634), 0, so.CLAlphaStr & StringTable2.GetText(812047), 0, so.CLAlphaStr & StringTable2.GetText(812047), 0, StringTable2.GetText(872634), 0, "", 0, StringTable2.GetText(505461), 0, head)
							Call ReportPrinter.WriteCell(StringTable2.GetText(973615), 0, StringTable2.GetText(973632), 0, StringTable2.GetText(973641), 0, StringTable2.GetText(973656), 0, StringTable2.GetText(973656), 0, StringTable2.GetText(794728), 0, StringTable2.GetText(527147), 0, StringTable2.GetText(872621), 0, head)
							Call ReportPrinter.SetPosition(head, 0, 0)
							odg = 1
						End If
						' A new array is made for every row, so rows with Censor = 0 leave v(2) to
						' v(5) as Nothing. Those estimate cells therefore print empty, and the
						' time text gets a suffix instead.
						v = New Object(8) {}
						v(1) = Format(.Time, so.FmtTime)
						If .Censor = 0 Then
							v(1) = v(1) & StringTable2.GetText(181242)
						Else
							v(2) = FormatHelpers.FormatNumber(.ST.Value, so.FmtPct)
							v(3) = FormatHelpers.FormatNumber(.ST.SE, so.FmtPct)
							v(4) = FormatHelpers.FormatNumber(.ST.Lower, so.FmtPct)
							v(5) = FormatHelpers.FormatNumber(.ST.Upper, so.FmtPct)
							' cv grows only on Censor = 1 rows, but it is printed on every row.
							' For example, counts 2 (Censor 1), 1 (Censor 0) and 3 (Censor 1)
							' print cumulative values 2, 2 and 5.
							cv = cv + .Count
						End If
						v(6) = .Risk
						v(7) = .Count
						v(8) = cv
						Call ReportPrinter.WriteCell(v(1), 0, v(2), so.DoubleFlag, v(3), so.DoubleFlag, v(4), so.DoubleFlag, v(5), so.DoubleFlag, v(6), so.DoubleFlag, v(7), so.DoubleFlag, v(8), so.DoubleFlag, head)
						' This table checks for a full page at MaxCount itself, with no headroom,
						' because it writes one row at a time.
						If (ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount) Then
							odg = 0
						End If
					End If
					End With
				Next gord
				Call ReportPrinter.Commit(head)

			Case 2
				' The test table needs at least two groups.
				If so.NumGroups = 1 Then Exit Sub
				ReportSettings.LayoutSettings.ReportStyle = 26
				Call RichTextHelper.AppendNote(pf.RichTextBox_Notes, StringTable2.GetText(973673))
				head.TitleRuler = body(5)
				Call ReportPrinter.PrintReport(head)
				Call ReportPrinter.ApplyTabsToSelection(body(1), head)
				' The heading spans four WriteCell rows, and only the last one fills the first
				' three columns.
				Call ReportPrinter.SetTabStops(body(13), 7, 0.5, 2.5, 2.8, 3.7, 4.8, 5.0, 6.5, 0, 1, 1, 1, 1, 0, 1)
				Call ReportPrinter.SetPosition(head, 1, 1)
				Call ReportPrinter.WriteTitle(StringTable2.GetText(973673), 0, head)
				Call ReportPrinter.ApplyTabsToSelection(body(13), head)
				Call ReportPrinter.WriteCell("", 0, "", 0, "", 0, "", 0, StringTable2.GetText(827533), 0, StringTable2.GetText(973716), 0, head)
				Call ReportPrinter.WriteCell("", 0, "", 0, "", 0, "", 0, StringTable2.GetText(256984), 0, StringTable2.GetText(973737), 0, head)
				Call ReportPrinter.WriteCell("", 0, "", 0, "", 0, StringTable2.GetText(529533), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(543432), 0, head)
				Call ReportPrinter.WriteCell(StringTable2.GetText(803098), 0, StringTable2.GetText(423462), 0, StringTable2.GetText(527415), 0, StringTable2.GetText(973756), 0, StringTable2.GetText(973756), 0, StringTable2.GetText(973769), 0, head)
				Call ReportPrinter.SetPosition(head, 0, 0)

				' One row is written per test. Its label comes from s(pg + 40) and its last column
				' from s(pg + 50), so s must hold entries up to 50 + NumTests.
				For pg = 1 To so.NumTests
					v = New Object(6) {}
					v(1) = s(pg + 40)
					v(2) = FormatHelpers.FormatNumber(so.CsValues(pg), so.FmtChi2)
					' Degrees of freedom are one less than the group count; for example, 4 groups
					' give 3, and the p-value is 1 minus MathHelper2.Evaluate of the statistic at
					' that df.
					degFree = so.NumGroups - 1.0
					v(3) = degFree
					pValue = 1 - MathHelper2.Evaluate(so.CsValues(pg), degFree)
					v(4) = FormatHelpers.FormatNumber(pValue, so.FmtPct)
					' When so.NMC is 0, column 5 stays empty and the extra row reporting the NMC
					' count is skipped.
					If (so.NMC > 0) Then v(5) = FormatHelpers.FormatNumber(so.RandProb(pg), so.FmtPct)
					v(6) = s(pg + 50)
					Call ReportPrinter.WriteCell(v(1), 0, v(2), so.DoubleFlag, v(3), so.DoubleFlag, v(4), so.DoubleFlag, v(5), so.DoubleFlag, v(6), 0, head)
				Next pg
				If (so.NMC > 0) Then
					Call ReportPrinter.WriteCell(StringTable2.GetText(963718) & CStr(so.NMC) & StringTable2.GetText(963807), 0, head)
				End If
				' The table is committed first. The three fixed text rows that follow reuse v(1)
				' and are committed as a separate block.
				Call ReportPrinter.Commit(head)
				v(1) = StringTable2.GetText(973792)
				Call ReportPrinter.WriteCell(v(1), 0, head)
				v(1) = StringTable2.GetText(973998)
				Call ReportPrinter.WriteCell(v(1), 0, head)
				v(1) = StringTable2.GetText(974190)
				Call ReportPrinter.WriteCell(v(1), 0, head)
				Call ReportPrinter.Commit(head)
			Case 3
				If so.NumGroups = 1 Then Exit Sub
				ReportSettings.LayoutSettings.ReportStyle = 15
				Call RichTextHelper.AppendNote(pf.RichTextBox_Notes, StringTable2.GetText(974382))
				head.TitleRuler = body(5)
				' Tab stops are set once, but the heading is printed again for each test, because
				' odg is cleared at the end of each test's block.
				Call ReportPrinter.SetTabStops(body(14), 7, 0.5, 2.25, 3.25, 4.25, 5.25, 6.25, 7.0, 0, 1, 1, 1, 1, 1, 1)
				odg = 0
				For pg = 1 To so.NumTests
					v = New Object(6) {}
					For strat = 1 To so.NumGroups
						If (odg = 0) Then
							Call ReportPrinter.PrintReport(head)
							Call ReportPrinter.ApplyTabsToSelection(body(14), head)
							Call ReportPrinter.SetPosition(head, 1, 1)
							' The block title is the test label from s(pg + 40) joined to a fixed
							' suffix.
							Call ReportPrinter.WriteTitle(s(pg + 40) & StringTable2.GetText(974439), 0, head)
							Call ReportPrinter.WriteCell("", 0, "", 0, StringTable2.GetText(127550), 0, StringTable2.GetText(740501), 0, head)
							Call ReportPrinter.WriteCell(StringTable2.GetText(111116), 0, StringTable2.GetText(710797), 0, StringTable2.GetText(267634), 0, StringTable2.GetText(710797), 0, head)
							Call ReportPrinter.SetPosition(head, 0, 0)
							odg = 1
						End If

						gn = so.GOrder(strat)
						v(1) = so.GroupLabels(gn)
						v(2) = FormatHelpers.FormatNumber(so.ZMatrix(pg, gn), so.FmtChi2)
						' Column 3 is the square root of the magnitude of the diagonal entry
						' ZScoreCube(pg, gn, gn). Column 4 divides ZMatrix by that root only when
						' the diagonal is positive. For example, ZMatrix 3 with diagonal 4 gives 2
						' and 1.5, and a diagonal of 0 or below leaves column 4 blank.
						v(3) = FormatHelpers.FormatNumber(Math.Sqrt(Math.Abs(so.ZScoreCube(pg, gn, gn))), so.FmtChi2)
						If (so.ZScoreCube(pg, gn, gn) > 0) Then
							v(4) = FormatHelpers.FormatNumber(so.ZMatrix(pg, gn) / Math.Sqrt(Math.Abs(so.ZScoreCube(pg, gn, gn))), so.FmtChi2)
						Else
							v(4) = ""
						End If

						Call ReportPrinter.WriteCell(v(1), 0, v(2), so.DoubleFlag, v(3), so.DoubleFlag, v(4), so.DoubleFlag, head)

						' This branch uses a strict greater-than test against MaxCount, where most
						' other branches use greater-or-equal.
						If (ReportSettings.LayoutSettings.CurrentCount > ReportSettings.LayoutSettings.MaxCount) Then odg = 0
					Next strat
					' After the group rows, a single p-value row is written using the same formula
					' as the test table.
					degFree = so.NumGroups - 1.0
					pValue = 1 - MathHelper2.Evaluate(so.CsValues(pg), degFree)
					v(1) = FormatHelpers.FormatNumber(pValue, so.FmtPct)
					Call ReportPrinter.WriteCell(StringTable2.GetText(974480) & v(1), 0, head)
					' Both outcomes clear odg, so every test opens with its own heading. Commit
					' runs only when the page has not passed MaxCount.
					If (ReportSettings.LayoutSettings.CurrentCount > ReportSettings.LayoutSettings.MaxCount) Then
						odg = 0
					Else
						odg = 0
						Call ReportPrinter.Commit(head)
					End If
				Next pg

			Case 4
				' The table has one row per reporting time per group, so it is skipped when there
				' are no times or when that product exceeds MaxRows.
				If (so.NumRelTimes = 0) Or ((so.NumRelTimes * so.NumGroups) > ReportSettings.MaxRows) Then Exit Sub
				Call RichTextHelper.AppendNote(pf.RichTextBox_Notes, StringTable2.GetText(336635))
				ReportSettings.LayoutSettings.ReportStyle = 4 + so.NumRelTimes * so.NumGroups
				' One group uses eight wide tab stops with no label column; several groups use
				' seven stops, with the label column first.
				If (so.NumGroups = 1) Then
					Call ReportPrinter.SetTabStopsWide(body(4), 8, 0.5, 1.8, 2.8, 3.8, 4.8, 5.4, 5.9, 6.5, 0, 1, 1, 1, 1, 1, 1, 1)
				Else
					Call ReportPrinter.SetTabStops(body(4), 7, 0.5, 1.8, 2.8, 3.8, 4.8, 5.8, 6.5, 0, 1, 1, 1, 1, 1, 1)
				End If
				odg = 0
				' Times form the outer loop and groups the inner loop, so multi-group output is
				' arranged as one block per time with one row per group.
				For rowNum = 1 To so.NumRelTimes
					For strat = 1 To so.NumGroups
						If (odg = 0) Then
							head.TitleRuler = body(5)
							Call ReportPrinter.PrintReport(head)
							Call AppHelpers.Tick()
							Call ReportPrinter.ApplyTabsToSelection(body(1), head)
							Call ReportPrinter.SetPosition(head, 1, 1)
							Call ReportPrinter.WriteTitle(StringTable2.GetText(974525), 0, head)
							If (so.NumGroups = 1) Then
								Call ReportPrinter.ApplyTabsToSelection(body(4), head)
								Call ReportPrinter.WriteCell("", 0, StringTable2.GetText(528267), 0, StringTable2.GetText(127550), 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, "", 0, head)
								Call ReportPrinter.WriteCell(StringTable2.GetText(973604), 0, StringTable2.GetText(350280), 0, StringTable2.GetText(267634), 0, so.CLAlphaStr & StringTable2.GetText(812047), 0, so.CLAlphaStr & StringTable2.GetText(812047), 0, StringTable2.GetText(872634), 0, head)
								Call ReportPrinter.WriteCell(StringTable2.GetText(973615), 0, StringTable2.GetText(973632), 0, StringTable2.GetText(973641), 0, StringTable2.GetText(973656), 0, StringTable2.GetText(973656), 0, StringTable2.GetText(794728), 0, head)
								Call ReportPrinter.SetPosition(head, 0, 0)
							Else
								Call ReportPrinter.ApplyTabsToSelection(body(4), head)
								Call ReportPrinter.WriteCell("", 0, "", 0, StringTable2.GetText(528267), 0, StringTable2.GetText(127550), 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, "", 0, head)
								Call ReportPrinter.WriteCell("", 0, StringTable2.GetText(973604), 0, StringTable2.GetText(350280), 0, StringTable2.GetText(267634), 0, so.CLAlphaStr & StringTable2.GetText(812047), 0, so.CLAlphaStr & StringTable2.GetText(812047), 0, StringTable2.GetText(872634), 0, head)
								Call ReportPrinter.WriteCell(so.GroupName, 0, StringTable2.GetText(973615), 0, StringTable2.GetText(973632), 0, StringTable2.GetText(973641), 0, StringTable2.GetText(973656), 0, StringTable2.GetText(973656), 0, StringTable2.GetText(794728), 0, head)
								Call ReportPrinter.SetPosition(head, 0, 0)
							End If
							odg = 1
						End If
						gn = so.GOrder(strat)
						so.GroupCount = gn
						maxt = so.RelTimes(rowNum)
						tsum = 0
						v = New Object(7) {}
						' In this one-line If, everything after Else belongs to the Else. The
						' label is therefore stored only for several groups, and t = 1 shifts the
						' remaining columns right by one.
						If (so.NumGroups = 1) Then t = 0 Else t = 1 : v(1) = so.GroupLabels(gn)
						v(t + 1) = FormatHelpers.FormatNumber(maxt, so.FmtTime)
						' atRisk takes Risk from the first row of the group whose time is at or
						' after maxt, within Negligible. For rows at 2, 5 and 9 with maxt 6, that
						' is the row at 9. If maxt is past every row of the group, atRisk stays 0.
						atRisk = 0
						For gord = 1 To so.N
							If (r(gord).GroupNum = gn AndAlso maxt <= r(gord).Time + ReportSettings.Negligible) Then
								atRisk = r(gord).Risk
								Exit For
							End If
						Next gord
						v(t + 6) = atRisk

						' Finds the Censor = 1 row whose estimate applies at maxt. A row qualifies
						' (f = 1) when its time matches maxt within Negligible, when the group's
						' next Censor = 1 row lies after maxt, or when the group's last row
						' (so.GroupLastObs) is at or after maxt. For Censor = 1 rows at 2, 5 and 9
						' and maxt 6: row 2 fails because 5 is not after 6, and row 5 qualifies
						' because 9 is.
						For gord = 1 To so.N - 1
							If (r(gord).GroupNum = gn And r(gord).Censor = 1) Then
								f = 0
								If (Math.Abs(r(gord).Time - maxt) < ReportSettings.Negligible) Then
									f = 1
								Else
									' The look-ahead stops at the group's next Censor = 1 row and
									' passes over rows of other groups. When that next row is the
									' group's last row and maxt equals its time, gord jumps to it,
									' so the last row's own values are reported. The final row of
									' r is reachable only through this jump, because the outer
									' loop ends at so.N - 1.
									For g = gord + 1 To so.N
										If (r(g).GroupNum = gn And r(g).Censor = 1) Then
											If (maxt < r(g).Time) Then
												f = 1
												Exit For
											ElseIf (maxt <= r(g).Time And g = so.GroupLastObs(gn)) Then
												gord = g
												f = 1
												Exit For
											Else
												Exit For
											End If
										ElseIf (r(g).GroupNum = gn And g = so.GroupLastObs(gn)) Then
											If (maxt <= r(g).Time) Then
												f = 1
												Exit For
											Else
												Exit For
											End If
										End If
									Next g
								End If
								' Values are reported when the row is at or before maxt. When maxt
								' precedes the row and nothing has been reported yet, default
								' cells are written. For example, maxt 1 with the first Censor = 1
								' row at 2 gives 1, 0, 1, 1. Setting gord past so.N ends the scan
								' after the first report. If no row qualifies, the estimate cells
								' stay blank.
								If ((r(gord).Time <= maxt And f = 1) Or (maxt < r(gord).Time And tsum = 0)) Then
									If (r(gord).Time <= maxt) Then
										v(t + 2) = FormatHelpers.FormatNumber(r(gord).ST.Value, so.FmtPct)
										v(t + 3) = FormatHelpers.FormatNumber(r(gord).ST.SE, so.FmtPct)
										v(t + 4) = FormatHelpers.FormatNumber(r(gord).ST.Lower, so.FmtPct)
										v(t + 5) = FormatHelpers.FormatNumber(r(gord).ST.Upper, so.FmtPct)
									Else
										v(t + 2) = FormatHelpers.FormatNumber(1.0, so.FmtPct)
										v(t + 3) = FormatHelpers.FormatNumber(0.0, so.FmtPct)
										v(t + 4) = FormatHelpers.FormatNumber(1.0, so.FmtPct)
										v(t + 5) = FormatHelpers.FormatNumber(1.0, so.FmtPct)
									End If
									tsum = r(gord).Time
									gord = so.N + 1
								End If
							End If
						Next gord
						Call ReportPrinter.WriteCell(v(1), 0, v(2), so.DoubleFlag, v(3), so.DoubleFlag, v(4), so.DoubleFlag, v(5), so.DoubleFlag, v(6), so.DoubleFlag, v(7), so.DoubleFlag, head)
						If (ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount) Then odg = 0
					Next strat
					' With several groups each time block is committed as a unit; a single group's
					' rows are committed only by the final Commit.
					If (so.NumGroups > 1) Then
						Call ReportPrinter.Commit(head)
						If (ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount) Then odg = 0
					End If
				Next rowNum
				Call ReportPrinter.Commit(head)
			Case 5
				' The table has one row per percentile per group, and the same MaxRows guard is
				' applied to that product.
				If (so.NumPercentiles = 0) Or ((so.NumPercentiles * so.NumGroups) > ReportSettings.MaxRows) Then Exit Sub
				Call RichTextHelper.AppendNote(pf.RichTextBox_Notes, StringTable2.GetText(336635))
				ReportSettings.LayoutSettings.ReportStyle = 4 + so.NumPercentiles * so.NumGroups
				odg = 0
				Call ReportPrinter.SetTabStops(body(2), 7, 0.5, 2.25, 3.25, 4.25, 5.25, 6.25, 7.0, 0, 1, 1, 1, 1, 1, 1)
				For rowNum = 1 To so.NumPercentiles
					' ci is printed in column 2 and 1 - ci in column 1; for example, 0.25 prints
					' as 0.75 and 0.25.
					ci = so.Percentiles(rowNum)
					For strat = 1 To so.NumGroups
						If (odg = 0) Then
							head.TitleRuler = body(5)
							Call ReportPrinter.PrintReport(head)
							Call AppHelpers.Tick()
							Call ReportPrinter.ApplyTabsToSelection(body(1), head)
							Call ReportPrinter.SetPosition(head, 1, 1)
							Call ReportPrinter.WriteTitle(StringTable2.GetText(593047), 0, head)
							If (so.NumGroups = 1) Then
								Call ReportPrinter.ApplyTabsToSelection(body(2), head)
								Call ReportPrinter.WriteCell("", 0, "", 0, "", 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, head)
								Call ReportPrinter.WriteCell("", 0, "", 0, "", 0, so.CLAlphaStr & StringTable2.GetText(812047), 0, so.CLAlphaStr & StringTable2.GetText(812047), 0, head)
								Call ReportPrinter.WriteCell(StringTable2.GetText(355198), 0, StringTable2.GetText(355198), 0, StringTable2.GetText(350280), 0, StringTable2.GetText(350280), 0, StringTable2.GetText(350280), 0, head)
								Call ReportPrinter.WriteCell(StringTable2.GetText(974590), 0, StringTable2.GetText(908290), 0, StringTable2.GetText(171937), 0, StringTable2.GetText(171937), 0, StringTable2.GetText(171937), 0, head)
							Else
								Call ReportPrinter.ApplyTabsToSelection(body(2), head)
								Call ReportPrinter.WriteCell("", 0, "", 0, "", 0, "", 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, head)
								Call ReportPrinter.WriteCell("", 0, "", 0, "", 0, "", 0, so.CLAlphaStr & StringTable2.GetText(812047), 0, so.CLAlphaStr & StringTable2.GetText(812047), 0, head)
								Call ReportPrinter.WriteCell("", 0, StringTable2.GetText(355198), 0, StringTable2.GetText(355198), 0, StringTable2.GetText(350280), 0, StringTable2.GetText(350280), 0, StringTable2.GetText(350280), 0, head)
								Call ReportPrinter.WriteCell(so.GroupName, 0, StringTable2.GetText(974590), 0, StringTable2.GetText(908290), 0, StringTable2.GetText(171937), 0, StringTable2.GetText(171937), 0, StringTable2.GetText(171937), 0, head)
							End If
							Call ReportPrinter.SetPosition(head, 0, 0)
							odg = 1
						End If
						gn = so.GOrder(strat)
						so.GroupCount = gn
						' All three results start at -1.7E+308 and are replaced only when a
						' qualifying row is found. Otherwise that start value is what FormatNumber
						' receives.
						tc = -1.7E+308
						sesc = -1.7E+308
						maxt = -1.7E+308
						tsum = 0
						For gord = 1 To so.N
							With r(gord)
							If (.GroupNum = gn And .Censor = 1) Then
								' maxt becomes the time of the first Censor = 1 row whose ST.Value
								' falls to 1 - ci or below. A 1e-15 tolerance catches values equal
								' to 1 - ci. For example, with ci 0.5 and values 0.8, 0.6, 0.5, it
								' takes the third row's time.
								If (maxt = -1.7E+308) Then
									If (.ST.Value <= 1.0 - ci Or Math.Abs(.ST.Value - (1.0 - ci)) < 1.0E-15) Then
										maxt = .Time
									End If
								End If
								' mint measures how far ST.Value is from 1 - ci in units of ST.SE,
								' on the scale chosen by so.CL_Type. For type 1 the scale is
								' linear: ST 0.6, ci 0.5 and SE 0.05 give (0.6 - 0.5) / 0.05 = 2.
								Select Case so.CL_Type
									Case 1
										mint = (.ST.Value - (1.0 - ci)) / .ST.SE
									Case 2
										If (.ST.Value > 0.0) Then
											crit = Math.Log(Math.Abs(.ST.Value))
											' An ST.Value of exactly 1 makes crit 0, whose log
											' cannot be taken, so mint is set to 100 instead. A
											' value of 0 or below gives mint 0.
											If (crit = 0.0) Then
												mint = 100.0
											Else
												' This is the log-of-log scale: the difference of
												' log|log ST| and log|log(1 - ci)| is multiplied by
												' log ST times ST and divided by SE.
												mint = Math.Log(Math.Abs(crit)) - Math.Log(Math.Abs(Math.Log(1.0 - ci)))
												mint = mint * crit * .ST.Value / .ST.SE
											End If
										Else
											mint = 0.0
										End If
									Case Else
										' This is the arcsine-square-root scale: twice the
										' difference of the two arcsines, times sqrt(ST(1 - ST)),
										' divided by SE.
										mint = MathHelper.ArcSin(Math.Sqrt(.ST.Value)) - MathHelper.ArcSin(Math.Sqrt(1.0 - ci))
										mint = mint * Math.Sqrt(Math.Abs(.ST.Value * (1.0 - .ST.Value)))
										mint = (mint + mint) / .ST.SE
								End Select
								' tc takes the first time mint drops to ZAlpha or below, and sesc
								' the last time mint is still at least -ZAlpha. The scan stops at
								' the first row below -ZAlpha. For example, with ZAlpha 1.96 and
								' mint values 2.0, 1.2, -2.5, both tc and sesc take the second
								' row's time, and the scan ends at the third row.
								If (tc = -1.7E+308 AndAlso mint <= so.ZAlpha) Then tc = .Time
								If (mint >= -so.ZAlpha) Then
									sesc = .Time
								End If
								If (mint < -so.ZAlpha) Then gord = so.N + 1
							End If
							End With
						Next gord
						v = New Object(6) {}
						' As in the fixed-time table, the label and the one-column shift apply
						' only when there are several groups.
						If (so.NumGroups = 1) Then t = 0 Else t = 1 : v(1) = so.GroupLabels(gn)
						v(t + 1) = FormatHelpers.FormatNumber(1.0 - ci, so.FmtPct)
						v(t + 2) = FormatHelpers.FormatNumber(ci, so.FmtPct)
						v(t + 3) = FormatHelpers.FormatNumber(maxt, so.FmtTime)
						v(t + 4) = FormatHelpers.FormatNumber(tc, so.FmtTime)
						v(t + 5) = FormatHelpers.FormatNumber(sesc, so.FmtTime)
						Call ReportPrinter.WriteCell(v(1), 0, v(2), so.DoubleFlag, v(3), so.DoubleFlag, v(4), so.DoubleFlag, v(5), so.DoubleFlag, v(6), so.DoubleFlag, head)
						If (ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount) Then
							odg = 0
						End If
					Next strat

					' Each percentile's block of group rows is committed together when there are
					' several groups.
					If (so.NumGroups > 1) Then Call ReportPrinter.Commit(head)
					If (ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount) Then odg = 0
				Next rowNum
				Call ReportPrinter.Commit(head)
			Case 6
				' This guard tests so.N instead of the number of times, but it keeps the same
				' MaxRows limit on times × groups.
				If (so.N = 0) Or ((so.NumRelTimes * so.NumGroups) > ReportSettings.MaxRows) Then Exit Sub
				Call RichTextHelper.AppendNote(pf.RichTextBox_Notes, StringTable2.GetText(974609))
				ReportSettings.LayoutSettings.ReportStyle = 3 + so.NumRelTimes * so.NumGroups
				odg = 0
				Call ReportPrinter.SetTabStops(body(11), 7, 0.5, 1.8, 2.8, 3.8, 4.8, 5.8, 6.5, 0, 1, 1, 1, 1, 1, 1)
				For rowNum = 1 To so.NumRelTimes
					maxt = so.RelTimes(rowNum)
					For strat = 1 To so.NumGroups
						If (odg = 0) Then
							' This table's header uses body(1) as its title ruler, where the
							' others use body(5), and it has no separate ApplyTabsToSelection call
							' for body(1).
							head.TitleRuler = body(1)
							Call ReportPrinter.PrintReport(head)
							Call AppHelpers.Tick()
							Call ReportPrinter.SetPosition(head, 1, 1)
							Call ReportPrinter.WriteTitle(StringTable2.GetText(974636), 0, head)
							Call ReportPrinter.ApplyTabsToSelection(body(11), head)
							If (so.NumGroups = 1) Then
								Call ReportPrinter.WriteCell("", 0, StringTable2.GetText(528267), 0, StringTable2.GetText(127550), 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, "", 0, head)
								Call ReportPrinter.WriteCell(StringTable2.GetText(973604), 0, StringTable2.GetText(812060), 0, StringTable2.GetText(267634), 0, so.CLAlphaStr & StringTable2.GetText(812047), 0, so.CLAlphaStr & StringTable2.GetText(812047), 0, StringTable2.GetText(872634), 0, head)
								Call ReportPrinter.WriteCell(StringTable2.GetText(973615), 0, StringTable2.GetText(974711), 0, StringTable2.GetText(974720), 0, StringTable2.GetText(974735), 0, StringTable2.GetText(974735), 0, StringTable2.GetText(794728), 0, head)
							Else
								Call ReportPrinter.WriteCell("", 0, "", 0, StringTable2.GetText(528267), 0, StringTable2.GetText(127550), 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, "", 0, head)
								Call ReportPrinter.WriteCell("", 0, StringTable2.GetText(973604), 0, StringTable2.GetText(812060), 0, StringTable2.GetText(267634), 0, so.CLAlphaStr & StringTable2.GetText(812047), 0, so.CLAlphaStr & StringTable2.GetText(812047), 0, StringTable2.GetText(872634), 0, head)
								Call ReportPrinter.WriteCell(so.GroupName, 0, StringTable2.GetText(973615), 0, StringTable2.GetText(974711), 0, StringTable2.GetText(974720), 0, StringTable2.GetText(974735), 0, StringTable2.GetText(974735), 0, StringTable2.GetText(794728), 0, head)
							End If
							Call ReportPrinter.SetPosition(head, 0, 0)
							odg = 1
						End If
						gn = so.GOrder(strat)
						so.GroupCount = gn
						' v is cleared for each group. The group label is passed to WriteCell separately
						' rather than through v.
						v = New Object(8) {}
						tsum = 0
						atRisk = 0
						For gord = 1 To so.N
							If (r(gord).GroupNum = gn AndAlso maxt <= r(gord).Time + ReportSettings.Negligible) Then
								atRisk = r(gord).Risk
								Exit For
							End If
						Next gord
						' The time is formatted with Format and so.FmtTime rather than
						' FormatNumber.
						v(1) = Format(maxt, so.FmtTime)
						v(6) = atRisk

						' Uses the same row search as the fixed-time survival table, but reports
						' the HT fields. When maxt precedes the first qualifying row, the defaults
						' are four zeros instead of 1, 0, 1, 1.
						For gord = 1 To so.N - 1
							If (r(gord).GroupNum = gn And r(gord).Censor = 1) Then
								f = 0
								If (Math.Abs(r(gord).Time - maxt) < ReportSettings.Negligible) Then
									f = 1
								Else
									For g = gord + 1 To so.N
										If (r(g).GroupNum = gn And r(g).Censor = 1) Then
											If (maxt < r(g).Time) Then
												f = 1
												Exit For
											ElseIf (maxt <= r(g).Time And g = so.GroupLastObs(gn)) Then
												gord = g
												f = 1
												Exit For
											Else
												Exit For
											End If
										ElseIf (r(g).GroupNum = gn And g = so.GroupLastObs(gn)) Then
											If (maxt <= r(g).Time) Then
												f = 1
												Exit For
											Else
												Exit For
											End If
										End If
									Next g
								End If
								If ((r(gord).Time <= maxt And f = 1) Or (maxt < r(gord).Time And tsum = 0)) Then
									If (r(gord).Time <= maxt) Then
										v(2) = FormatHelpers.FormatNumber(r(gord).HT.Value, so.FmtPct)
										v(3) = FormatHelpers.FormatNumber(r(gord).HT.SE, so.FmtPct)
										v(4) = FormatHelpers.FormatNumber(r(gord).HT.Lower, so.FmtPct)
										v(5) = FormatHelpers.FormatNumber(r(gord).HT.Upper, so.FmtPct)
									Else
										v(2) = FormatHelpers.FormatNumber(0.0, so.FmtPct)
										v(3) = FormatHelpers.FormatNumber(0.0, so.FmtPct)
										v(4) = FormatHelpers.FormatNumber(0.0, so.FmtPct)
										v(5) = FormatHelpers.FormatNumber(0.0, so.FmtPct)
									End If
									tsum = r(gord).Time
									gord = so.N + 1
								End If
							End If
						Next gord
						' v carries no label; with several groups the label is passed as an extra
						' first cell, shifting v(1) to v(6) one column right.
						If (so.NumGroups = 1) Then
							Call ReportPrinter.WriteCell(v(1), 0, v(2), so.DoubleFlag, v(3), so.DoubleFlag, v(4), so.DoubleFlag, v(5), so.DoubleFlag, v(6), so.DoubleFlag, head)
						Else
							Call ReportPrinter.WriteCell(so.GroupLabels(gn), 0, v(1), 0, v(2), so.DoubleFlag, v(3), so.DoubleFlag, v(4), so.DoubleFlag, v(5), so.DoubleFlag, v(6), so.DoubleFlag, head)
						End If
						If (ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount) Then odg = 0
					Next strat
					If (so.NumGroups > 1) Then
						Call ReportPrinter.Commit(head)
					End If
					If (ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount) Then odg = 0
				Next rowNum

				Call ReportPrinter.Commit(head)
			Case 7
				' Mirrors the single-group listing of case 1, but prints the HT fields and uses a
				' style of 3 plus the group's row count.
				gn = so.GroupCount
				If (so.KMGroups(gn).N = 0) Or (so.KMGroups(gn).N > ReportSettings.MaxRows) Then Exit Sub
				Call RichTextHelper.AppendNote(pf.RichTextBox_Notes, StringTable2.GetText(974609))
				ReportSettings.LayoutSettings.ReportStyle = 3 + so.KMGroups(gn).N
				odg = 0

				cv = 0
				Call ReportPrinter.SetTabStopsWide(body(4), 8, 0.5, 1.8, 2.8, 3.8, 4.8, 5.4, 5.9, 6.5, 0, 1, 1, 1, 1, 1, 1, 1)
				For gord = 1 To so.N
					With r(gord)
					If (.GroupNum = gn) Then
						If (odg = 0) Then
							head.TitleRuler = body(5)
							Call ReportPrinter.PrintReport(head)
							Call AppHelpers.Tick()
							Call ReportPrinter.ApplyTabsToSelection(body(1), head)
							Call ReportPrinter.SetPosition(head, 1, 1)
							If so.NumGroups = 1 Then
								Call ReportPrinter.WriteTitle(StringTable2.GetText(974752), 0, head)
							Else
								Call ReportPrinter.WriteTitle(StringTable2.GetText(974829) & so.GroupName & StringTable2.GetText(519221) & so.GroupLabels(gn), 0, head)
							End If
							' v briefly holds three heading texts for the last two heading rows
							' and is replaced for the data row at the next assignment.
							v = New Object(8) {}
							v(1) = StringTable2.GetText(527147)
							v(2) = StringTable2.GetText(872621)
							v(3) = StringTable2.GetText(505461)
							Call ReportPrinter.ApplyTabsToSelection(body(4), head)
							Call ReportPrinter.WriteCell("", 0, StringTable2.GetText(528267), 0, StringTable2.GetText(127550), 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, "", 0, "", 0, "", 0, head)
							Call ReportPrinter.WriteCell(StringTable2.GetText(973604), 0, StringTable2.GetText(812060), 0, StringTable2.GetText(267634), 0, so.CLAlphaStr & StringTable2.GetText(812047), 0, so.CLAlphaStr & StringTable2.GetText(812047), 0, StringTable2.GetText(872634), 0, "", 0, v(3), 0, head)
							Call ReportPrinter.WriteCell(StringTable2.GetText(973615), 0, StringTable2.GetText(974711), 0, StringTable2.GetText(974720), 0, StringTable2.GetText(974735), 0, StringTable2.GetText(974735), 0, StringTable2.GetText(794728), 0, v(1), 0, v(2), 0, head)
							Call ReportPrinter.SetPosition(head, 0, 0)
							odg = 1
						End If
						v = New Object(8) {}
						v(1) = Format(.Time, so.FmtTime)
						If (.Censor = 0) Then
							v(1) = v(1) & StringTable2.GetText(181242)
						Else
							v(2) = FormatHelpers.FormatNumber(.HT.Value, so.FmtPct)
							v(3) = FormatHelpers.FormatNumber(.HT.SE, so.FmtPct)
							v(4) = FormatHelpers.FormatNumber(.HT.Lower, so.FmtPct)
							v(5) = FormatHelpers.FormatNumber(.HT.Upper, so.FmtPct)
							' As in case 1, the cumulative count grows only on Censor = 1 rows but
							' is shown on every row.
							cv = cv + .Count
						End If
						v(6) = .Risk
						v(7) = .Count
						v(8) = cv

						Call ReportPrinter.WriteCell(v(1), 0, v(2), so.DoubleFlag, v(3), so.DoubleFlag, v(4), so.DoubleFlag, v(5), so.DoubleFlag, v(6), so.DoubleFlag, v(7), so.DoubleFlag, v(8), so.DoubleFlag, head)
						If (ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount) Then odg = 0
					End If
					End With
				Next gord
				Call ReportPrinter.Commit(head)
			Case 8
				If (so.N = 0) Or ((so.NumRelTimes * so.NumGroups) > ReportSettings.MaxRows) Then Exit Sub
				' The style adds 5 to the times × groups count, where the other fixed-time tables
				' add 3 or 4.
				ReportSettings.LayoutSettings.ReportStyle = 5 + so.NumRelTimes * so.NumGroups
				' The note text comes from s(81) rather than from StringTable2.
				Call RichTextHelper.AppendNote(pf.RichTextBox_Notes, s(81))
				odg = 0
				Call ReportPrinter.SetTabStops(body(9), 7, 0.5, 2.25, 3.5, 4.75, 6.0, 7.0, 7.5, 0, 1, 1, 1, 1, 1, 1)
				For rowNum = 1 To so.NumRelTimes
					For strat = 1 To so.NumGroups
						If (odg = 0) Then
							head.TitleRuler = body(5)
							Call ReportPrinter.PrintReport(head)
							Call ReportPrinter.ApplyTabsToSelection(body(1), head)
							Call ReportPrinter.SetPosition(head, 1, 1)
							Call ReportPrinter.WriteTitle(StringTable2.GetText(974916), 0, head)
							title = ""
							Call ReportPrinter.ApplyTabsToSelection(body(9), head)
							ngpg = 4
							' Each z array has slots 0 to 4, and WeibullAnalysis.SetDistTitleWords
							' fills them with heading words. Only slots 1 to 4 are printed, and a
							' heading row is skipped when all five of its texts are empty.
							ReDim z1(ngpg), z2(ngpg), z3(ngpg), z4(ngpg), z5(ngpg)
							Call WeibullAnalysis.SetDistTitleWords(3, so.CLAlphaStr & StringTable2.GetText(811933), StringTable2.GetText(908233), so.LHazardRate, z4)
							Call WeibullAnalysis.SetDistTitleWords(3, so.CLAlphaStr & StringTable2.GetText(811948), StringTable2.GetText(908233), so.LHazardRate, z5)
							Call WeibullAnalysis.SetDistTitleWords(0, "", "", so.LFailureTime, z1)
							Call WeibullAnalysis.SetDistTitleWords(0, StringTable2.GetText(409008), "", so.LHazardRate, z2)
							Call WeibullAnalysis.SetDistTitleWords(0, StringTable2.GetText(908336), "", so.LHazardRate, z3)
							For ods = 1 To ngpg
								If Len(z1(ods) & z2(ods) & z3(ods) & z4(ods) & z5(ods)) > 0 Then
									If (so.NumGroups = 1) Then
										Call ReportPrinter.WriteCell(z1(ods), 0, z2(ods), 0, z3(ods), 0, z4(ods), 0, z5(ods), 0, head)
									Else
										' With several groups, so.GroupName goes only on the
										' fourth heading row, above the label column.
										If ods = ngpg Then title = so.GroupName Else title = ""
										Call ReportPrinter.WriteCell(title, 0, z1(ods), 0, z2(ods), 0, z3(ods), 0, z4(ods), 0, z5(ods), 0, head)
									End If
								End If
							Next ods
							Call ReportPrinter.SetPosition(head, 0, 0)
							odg = 1
						End If
						gn = so.GOrder(strat)
						v = New Object(5) {}
						' Column 1 comes from row 0 of so.HR at this time index. Columns 2 to 5
						' come from the group's row of so.HR, so.HRV, so.HRCLL and so.HRCLU.
						v(1) = FormatHelpers.FormatNumber(so.HR(0, rowNum), so.FmtTime)
						v(2) = FormatHelpers.FormatNumber(so.HR(gn, rowNum), so.FmtPct)
						v(3) = FormatHelpers.FormatNumber(so.HRV(gn, rowNum), so.FmtPct)
						v(4) = FormatHelpers.FormatNumber(so.HRCLL(gn, rowNum), so.FmtPct)
						v(5) = FormatHelpers.FormatNumber(so.HRCLU(gn, rowNum), so.FmtPct)
						If (so.NumGroups = 1) Then
							Call ReportPrinter.WriteCell(v(1), so.DoubleFlag, v(2), so.DoubleFlag, v(3), so.DoubleFlag, v(4), so.DoubleFlag, v(5), so.DoubleFlag, head)
						Else
							Call ReportPrinter.WriteCell(so.GroupLabels(gn), 0, v(1), so.DoubleFlag, v(2), so.DoubleFlag, v(3), so.DoubleFlag, v(4), so.DoubleFlag, v(5), so.DoubleFlag, head)
						End If
						' With several groups, the commit-or-new-header decision is taken once per
						' time, after the last group, so a time block stays together. A single
						' group only clears odg and relies on the final Commit.
						If (so.NumGroups > 1 And strat = so.NumGroups) Then
							If (ReportSettings.LayoutSettings.CurrentCount > ReportSettings.LayoutSettings.MaxCount) Then
								odg = 0
							Else
								Call ReportPrinter.Commit(head)
							End If
						ElseIf (ReportSettings.LayoutSettings.CurrentCount > ReportSettings.LayoutSettings.MaxCount) Then
							odg = 0
						End If
					Next strat
					If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount Then odg = 0
				Next rowNum

				Call ReportPrinter.Commit(head)
			Case 9
				If (so.NumGroups = 1) Then Exit Sub
				ReportSettings.LayoutSettings.ReportStyle = 15
				Call RichTextHelper.AppendNote(pf.RichTextBox_Notes, StringTable2.GetText(770659))
				head.TitleRuler = body(5)
				Call ReportPrinter.SetTabStops(body(14), 7, 0.5, 2.25, 3.25, 4.25, 5.25, 6.25, 7.0, 0, 1, 1, 1, 1, 1, 1)
				odg = 0
				' Visits every ordered pair of distinct groups, so each pair appears in both
				' directions; for example, 3 groups give 6 rows.
				For t = 1 To so.NumGroups
					gn = so.GOrder(t)
					For t1 = 1 To so.NumGroups
						gf = so.GOrder(t1)
						If (gn <> gf) Then
							If (odg = 0) Then
								' odg is set before the heading is written, unlike the earlier
								' tables, which set it after.
								odg = 1
								Call ReportPrinter.PrintReport(head)
								Call ReportPrinter.ApplyTabsToSelection(body(14), head)
								Call ReportPrinter.SetPosition(head, 1, 1)
								Call ReportPrinter.WriteTitle(StringTable2.GetText(770659), 0, head)
								Call ReportPrinter.WriteCell("", 0, "", 0, "", 0, "", 0, "", 0, StringTable2.GetText(974957), 0, "", 0, head)
								Call ReportPrinter.WriteCell("", 0, "", 0, "", 0, "", 0, "", 0, StringTable2.GetText(974966), 0, "", 0, head)
								Call ReportPrinter.WriteCell("", 0, StringTable2.GetText(752713), 0, StringTable2.GetText(974979), 0, StringTable2.GetText(712926), 0, StringTable2.GetText(812060), 0, StringTable2.GetText(812060), 0, StringTable2.GetText(974996), 0, head)
								Call ReportPrinter.WriteCell("", 0, StringTable2.GetText(84703), 0, StringTable2.GetText(872621), 0, StringTable2.GetText(872621), 0, StringTable2.GetText(975009), 0, StringTable2.GetText(737164), 0, StringTable2.GetText(975020), 0, head)
								Call ReportPrinter.WriteCell(StringTable2.GetText(26418), 0, StringTable2.GetText(975029), 0, StringTable2.GetText(975044), 0, StringTable2.GetText(975059), 0, StringTable2.GetText(975074), 0, StringTable2.GetText(975093), 0, StringTable2.GetText(835684), 0, head)
								Call ReportPrinter.SetPosition(head, 0, 0)
							End If
							v = New Object(7) {}
							v(1) = so.GroupLabels(gn) & StringTable2.GetText(175667) & so.GroupLabels(gf)
							' Each cell joins the two groups' values with the same separator text
							' used in the pair label; here it joins each group's total row sum.
							v(2) = CStr(so.KMGroups(gn).SumRowsCensor + so.KMGroups(gn).SumRowsFail) & StringTable2.GetText(175667) & CStr(so.KMGroups(gf).SumRowsCensor + so.KMGroups(gf).SumRowsFail)
							v(3) = CStr(so.HazardStrata(gn, gf).ObservedA) & StringTable2.GetText(175667) & CStr(so.HazardStrata(gn, gf).ObservedB)
							' v(5) first holds ExpectedB so it can be joined into v(4). It is then
							' reused for the joined hazard ratios, and v(6) is likewise reused for
							' the ratio value after serving as the second hazard ratio.
							v(4) = FormatHelpers.FormatNumber(so.HazardStrata(gn, gf).ExpectedA, StringTable2.GetText(513868))
							v(5) = FormatHelpers.FormatNumber(so.HazardStrata(gn, gf).ExpectedB, StringTable2.GetText(513868))
							v(4) = v(4) & StringTable2.GetText(175667) & v(5)
							v(5) = FormatHelpers.FormatNumber(so.HazardStrata(gn, gf).HazardRatioA, StringTable2.GetText(513868))
							v(6) = FormatHelpers.FormatNumber(so.HazardStrata(gn, gf).HazardRatioB, StringTable2.GetText(513868))
							v(5) = v(5) & StringTable2.GetText(175667) & v(6)
							v(6) = FormatHelpers.FormatNumber(so.HazardStrata(gn, gf).RatioCM.Value, so.FmtRatio)
							v(7) = FormatHelpers.FormatNumber(so.HazardStrata(gn, gf).Variance, so.FmtRatio)
							Call ReportPrinter.WriteCell(v(1), 0, v(2), so.DoubleFlag, v(3), so.DoubleFlag, v(4), so.DoubleFlag, v(5), so.DoubleFlag, v(6), so.DoubleFlag, v(7), so.DoubleFlag, head)
							If (ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount) Then odg = 0
						End If
					Next t1
				Next t
				Call ReportPrinter.Commit(head)
				Call ReportPrinter.Commit(head)
			Case 10
				If (so.NumGroups = 1) Then Exit Sub
				ReportSettings.LayoutSettings.ReportStyle = 15
				Call RichTextHelper.AppendNote(pf.RichTextBox_Notes, StringTable2.GetText(770714))
				head.TitleRuler = body(5)
				Call ReportPrinter.SetTabStops(body(14), 7, 0.5, 2.25, 3.25, 4.25, 5.25, 6.25, 6.9, 0, 1, 1, 1, 1, 1, 1)
				odg = 0
				' p1 is built once and used as the heading for both limit columns.
				p1 = so.CLAlphaStr & StringTable2.GetText(812047)
				For t = 1 To so.NumGroups
					gn = so.GOrder(t)
					For t1 = 1 To so.NumGroups
						gf = so.GOrder(t1)
						If (gn <> gf) Then
							If (odg = 0) Then
								odg = 1
								Call ReportPrinter.PrintReport(head)
								Call ReportPrinter.ApplyTabsToSelection(body(14), head)
								Call ReportPrinter.SetPosition(head, 1, 1)
								Call ReportPrinter.WriteTitle(StringTable2.GetText(770714), 0, head)
								Call ReportPrinter.WriteCell("", 0, StringTable2.GetText(974957), 0, "", 0, "", 0, "", 0, "", 0, head)
								Call ReportPrinter.WriteCell("", 0, StringTable2.GetText(974966), 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, StringTable2.GetText(755327), 0, StringTable2.GetText(755327), 0, head)
								Call ReportPrinter.WriteCell("", 0, StringTable2.GetText(812060), 0, p1, 0, p1, 0, StringTable2.GetText(812060), 0, StringTable2.GetText(812060), 0, head)
								Call ReportPrinter.WriteCell("", 0, StringTable2.GetText(737164), 0, StringTable2.GetText(413325), 0, StringTable2.GetText(413325), 0, StringTable2.GetText(737164), 0, StringTable2.GetText(737164), 0, head)
								Call ReportPrinter.WriteCell(StringTable2.GetText(26418), 0, StringTable2.GetText(975093), 0, StringTable2.GetText(975102), 0, StringTable2.GetText(975102), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(627203), 0, head)
								Call ReportPrinter.SetPosition(head, 0, 0)
							End If

							v = New Object(7) {}
							v(1) = so.GroupLabels(gn) & StringTable2.GetText(175667) & so.GroupLabels(gf)
							' The ratio value and its limits are formatted with FmtRatio, and the
							' LRatioCM value and SE with FmtPct.
							v(2) = FormatHelpers.FormatNumber(so.HazardStrata(gn, gf).RatioCM.Value, so.FmtRatio)
							v(3) = FormatHelpers.FormatNumber(so.HazardStrata(gn, gf).RatioCM.Lower, so.FmtRatio)
							v(4) = FormatHelpers.FormatNumber(so.HazardStrata(gn, gf).RatioCM.Upper, so.FmtRatio)
							v(5) = FormatHelpers.FormatNumber(so.HazardStrata(gn, gf).LRatioCM.Value, so.FmtPct)
							v(6) = FormatHelpers.FormatNumber(so.HazardStrata(gn, gf).LRatioCM.SE, so.FmtPct)
							Call ReportPrinter.WriteCell(v(1), 0, v(2), so.DoubleFlag, v(3), so.DoubleFlag, v(4), so.DoubleFlag, v(5), so.DoubleFlag, v(6), so.DoubleFlag, v(7), so.DoubleFlag, head)
							If (ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount) Then odg = 0
						End If
					Next t1
				Next t
				Call ReportPrinter.Commit(head)
				Call ReportPrinter.Commit(head)
			Case 11
				If (so.NumGroups = 1) Then Exit Sub
				ReportSettings.LayoutSettings.ReportStyle = 15
				Call RichTextHelper.AppendNote(pf.RichTextBox_Notes, StringTable2.GetText(770795))
				head.TitleRuler = body(5)
				Call ReportPrinter.SetTabStops(body(14), 7, 0.5, 2.25, 3.25, 4.25, 5.25, 6.1, 6.9, 0, 1, 1, 1, 1, 1, 1)
				odg = 0
				p1 = so.CLAlphaStr & StringTable2.GetText(812047)
				For t = 1 To so.NumGroups
					gn = so.GOrder(t)
					For t1 = 1 To so.NumGroups
						gf = so.GOrder(t1)
						If (gn <> gf) Then
							If (odg = 0) Then
								odg = 1
								Call ReportPrinter.PrintReport(head)
								Call ReportPrinter.ApplyTabsToSelection(body(14), head)
								Call ReportPrinter.SetPosition(head, 1, 1)
								Call ReportPrinter.WriteTitle(StringTable2.GetText(770795), 0, head)
								' The heading uses five rows, with the column titles only on the
								' last one.
								Call ReportPrinter.WriteCell("", 0, "", 0, "", 0, StringTable2.GetText(974957), 0, "", 0, StringTable2.GetText(975107), 0, "", 0, head)
								Call ReportPrinter.WriteCell("", 0, StringTable2.GetText(974957), 0, StringTable2.GetText(975107), 0, StringTable2.GetText(974966), 0, StringTable2.GetText(974957), 0, StringTable2.GetText(975122), 0, StringTable2.GetText(975107), 0, head)
								Call ReportPrinter.WriteCell("", 0, StringTable2.GetText(974966), 0, StringTable2.GetText(975122), 0, StringTable2.GetText(770976), 0, StringTable2.GetText(974966), 0, StringTable2.GetText(770976), 0, StringTable2.GetText(975122), 0, head)
								Call ReportPrinter.WriteCell("", 0, StringTable2.GetText(812060), 0, StringTable2.GetText(812060), 0, StringTable2.GetText(256984), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(256984), 0, StringTable2.GetText(529533), 0, head)
								Call ReportPrinter.WriteCell(StringTable2.GetText(26418), 0, StringTable2.GetText(737164), 0, StringTable2.GetText(737164), 0, StringTable2.GetText(745375), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(745375), 0, StringTable2.GetText(527484), 0, head)
								Call ReportPrinter.SetPosition(head, 0, 0)
							End If

							v = New Object(7) {}
							v(1) = so.GroupLabels(gn) & StringTable2.GetText(175667) & so.GroupLabels(gf)
							' Each pair row shows two ratio estimates, followed by a
							' statistic-and-probability pair for each hypothesis record.
							v(2) = FormatHelpers.FormatNumber(so.HazardStrata(gn, gf).RatioCM.Value, so.FmtRatio)
							v(3) = FormatHelpers.FormatNumber(so.HazardStrata(gn, gf).RatioMH.Value, so.FmtRatio)
							v(4) = FormatHelpers.FormatNumber(so.HazardStrata(gn, gf).CsCmHypothesis.Ts, so.FmtChi2)
							v(5) = FormatHelpers.FormatNumber(so.HazardStrata(gn, gf).CsCmHypothesis.Prob, so.FmtPct)
							v(6) = FormatHelpers.FormatNumber(so.HazardStrata(gn, gf).CsMhHypothesis.Ts, so.FmtChi2)
							v(7) = FormatHelpers.FormatNumber(so.HazardStrata(gn, gf).CsMhHypothesis.Prob, so.FmtPct)
							Call ReportPrinter.WriteCell(v(1), 0, v(2), so.DoubleFlag, v(3), so.DoubleFlag, v(4), so.DoubleFlag, v(5), so.DoubleFlag, v(6), so.DoubleFlag, v(7), so.DoubleFlag, head)
							If (ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount) Then odg = 0
						End If
					Next t1
				Next t
				Call ReportPrinter.Commit(head)
				Call ReportPrinter.Commit(head)
		End Select
	End Sub

End Module
End Namespace
