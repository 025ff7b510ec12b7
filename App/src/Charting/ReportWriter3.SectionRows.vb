' Builds one section of a statistical report by writing table rows through ReportPrinter for a
' single analysis model chosen by an integer code from 1 to 24. BuildSectionRows registers the
' section, positions the printer, and then enters one Select Case branch. Each branch writes a
' title, commits it, sets and applies a tab layout, and writes three rows of column headings. It
' then emits the body rows, either confidence-limit rows through FormatConstraintLimits or
' hypothesis rows through HypothesisTests.WriteHypothesisRow. Every branch reads from the same
' AnalysisInput and bootstrap data and writes into the same he state, which closes with two
' commits.
Namespace Charting
Partial Module ReportWriter3

    ''' <summary>
    ''' The only entry point here. Model picks the branch; Pass supplies every statistic, flag and
    ''' number format; Boot supplies bootstrap results used in models 1 to 3; he is the printer
    ''' state that every ReportPrinter call reads and changes. FirstRow, LastRow and SectionList are
    ''' used only in the opening AddSection call. All parameters are ByRef, so any change a callee
    ''' makes to he or SectionList is visible to the caller afterwards. A Model outside 1 to 24
    ''' matches no branch, so only the opening setup and the two closing commits run.
    ''' </summary>
    Public Sub BuildSectionRows(ByRef Model As Integer, ByRef Pass As Statistics.AnalysisInput, ByRef Boot As Network.BootType, ByRef he As PlotData.HeType, ByRef FirstRow As Integer, ByRef LastRow As Integer, ByRef SectionList() As PlotData.SectionListType)

        ' Scratch limits record built by hand when a row's value and limits do not already exist
        ' as a ConLimType in Pass. It is reused within one branch: in model 2 the risk-ratio block
        ' fills Value, Lower and Upper, and the bootstrap block then overwrites the same three
        ' fields. Only model 1 also sets SE.
        Dim ConLim As EquivalenceTests.ConLimType = Nothing
        ' Starts at 0 on every call. The same variable is handed to each FormatConstraintLimits
        ' call in models 1 to 3, so all the limit rows of one section share it. The hypothesis-row
        ' branches never use it.
        Dim Counter As Integer = 0
        ' Registers the section with the printer before anything is written. FirstRow is passed
        ' twice, once in the first position and once next to LastRow, and SectionList goes with
        ' it.
        ReportPrinter.AddSection(FirstRow, FirstRow, LastRow, SectionList)
        ' Runs once per section, before the cursor is placed and before any title or cell is
        ' written. The branches below therefore write after whatever this call leaves in he.
        ReportPrinter.PrintReport(he)
        ' LimitText1 to LimitText3 are given values only by ResolveLabels, which is called in
        ' models 4, 5 and 6. They are read only inside the block that makes that call.
        Dim LimitText2 As String
        ' Holds the single summary figure that models 4 to 24 print beneath the title. Each of
        ' those branches recomputes it or sets it to -1.7E+308 when its proportion check fails.
        Dim Temp As Double
        ' Tab layout record. Each branch hands it to SetTabStops before ApplyTabsToSelection reads
        ' it, so no layout carries over from an earlier call.
        Dim Header As PlotData.RulerType
        ' NoteText, RejectText and AcceptText are reset at the start of the hypothesis branches.
        ' Only models 4 to 6 pass them to ResolveLabels, where they can be changed before the rows
        ' use them.
        Dim NoteText As String
        Dim RejectText As String
        Dim AcceptText As String
        Dim LimitText3 As String
        Dim LimitText1 As String
        ' Places the printer at position (1, 1) before the title. Each branch later calls
        ' SetPosition with (0, 0) after its heading rows, so the two settings bracket the title
        ' and heading block.
        ReportPrinter.SetPosition(he, 1, 1)
        ' Set after PrintReport and SetPosition but before any branch runs, so every title written
        ' below already sees FirstSectionTitle = 1 in he.
        he.FirstSectionTitle = 1
        ' Chooses the layout and content of the section. Models 1 to 3 list confidence-limit rows
        ' for the difference, the ratio and the odds ratio. Models 4 to 24 print a summary figure
        ' and hypothesis-test rows. Each branch sets up the whole table itself and shares nothing
        ' with the other branches, so changing one branch does not affect the others.
        Select Case Model
            Case 1
                ' Model 1 is the difference section. Its title is committed before the tab layout
                ' is built, unlike models 4 to 24, which write a summary cell before their commit.
                ReportPrinter.WriteTitle(StringTable2.GetText(1088722), 0, he)
                ReportPrinter.Commit(he)
                ' First of three tab layouts, shared by models 1, 2 and 3. The leading 7 is
                ' followed by seven positions (0.5 to 7) and seven flags (0 for the first stop, 1
                ' for the rest). To change the columns for one of these models without changing
                ' the other two, the call must be changed in that branch alone.
                ReportPrinter.SetTabStops(Header, 7, 0.5, 3.7, 5, 6.3, 6.5, 6.9, 7, 0, 1, 1, 1, 1, 1, 1)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ' Three heading rows of four cells each. The third and fourth cells of the first
                ' row join a table string with Pass.GroupLabel, so the group name appears in two
                ' column headings. The same three rows are repeated in models 2 and 3.
                ReportPrinter.WriteCell(StringTable2.GetText(752663), 0, "", 0, StringTable2.GetText(83975) & Pass.GroupLabel, 0, StringTable2.GetText(84038) & Pass.GroupLabel, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(1086922), 0, StringTable2.GetText(756746), 0, StringTable2.GetText(752663), 0, StringTable2.GetText(752663), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(713704), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(735577), 0, StringTable2.GetText(735577), 0, he)
                ' Resets the position after the heading rows so that the limit rows below start
                ' from the printer's (0, 0) setting.
                ReportPrinter.SetPosition(he, 0, 0)
                ' Each DiffInterval block carries its own Active flag as the enable argument,
                ' together with a ready-made CI record. All rows in this model are formatted with
                ' Pass.DiffFormat.
                FormatConstraintLimits(Pass.DiffInterval1.Active, 0, StringTable2.GetText(668061), Pass.DiffInterval1.CI, Pass.DiffFormat, Counter, he)
                FormatConstraintLimits(Pass.DiffInterval2.Active, 0, StringTable2.GetText(1088807), Pass.DiffInterval2.CI, Pass.DiffFormat, Counter, he)
                ' The seven DiffLimits rows are gated by the one Pass.ShowLimits setting, so they
                ' appear or disappear together. The second argument is 0 for the first three and 1
                ' for the last four.
                FormatConstraintLimits(Pass.ShowLimits, 0, StringTable2.GetText(1088844), Pass.DiffLimits1, Pass.DiffFormat, Counter, he)
                FormatConstraintLimits(Pass.ShowLimits, 0, StringTable2.GetText(1088901), Pass.DiffLimits2, Pass.DiffFormat, Counter, he)
                FormatConstraintLimits(Pass.ShowLimits, 0, StringTable2.GetText(1088958), Pass.DiffLimits3, Pass.DiffFormat, Counter, he)
                FormatConstraintLimits(Pass.ShowLimits, 1, StringTable2.GetText(1089015), Pass.DiffLimits4, Pass.DiffFormat, Counter, he)
                FormatConstraintLimits(Pass.ShowLimits, 1, StringTable2.GetText(1089044), Pass.DiffLimits5, Pass.DiffFormat, Counter, he)
                FormatConstraintLimits(Pass.ShowLimits, 1, StringTable2.GetText(1089083), Pass.DiffLimits6, Pass.DiffFormat, Counter, he)
                FormatConstraintLimits(Pass.ShowLimits, 1, StringTable2.GetText(1089130), Pass.DiffLimits7, Pass.DiffFormat, Counter, he)
                ' The bootstrap row is added only when Boot.Active is nonzero. ConLim is filled
                ' straight from Boot.P2B.D with no transform. Its S field becomes SE, and the
                ' first element (index 1) of the LCL and UCL arrays becomes Lower and Upper.
                ' Boot.Active, converted with CInt, is also passed as the row's enable argument.
                If Boot.Active <> 0 Then
                    ConLim.Value = Boot.P2B.D.Value
                    ConLim.SE = Boot.P2B.D.S
                    ConLim.Lower = Boot.P2B.D.LCL(1)
                    ConLim.Upper = Boot.P2B.D.UCL(1)
                    FormatConstraintLimits(CInt(Boot.Active), 1, StringTable2.GetText(668189), ConLim, Pass.DiffFormat, Counter, he)
                End If
            Case 2
                ' Model 2 is the ratio section. Its title, layout and heading rows match model 1.
                ' Its body rows use Pass.RatioFormat and the Ratio fields instead of the Diff
                ' fields.
                ReportPrinter.WriteTitle(StringTable2.GetText(1089171), 0, he)
                ReportPrinter.Commit(he)
                ReportPrinter.SetTabStops(Header, 7, 0.5, 3.7, 5, 6.3, 6.5, 6.9, 7, 0, 1, 1, 1, 1, 1, 1)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ReportPrinter.WriteCell(StringTable2.GetText(752663), 0, "", 0, StringTable2.GetText(83975) & Pass.GroupLabel, 0, StringTable2.GetText(84038) & Pass.GroupLabel, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(1086922), 0, StringTable2.GetText(756746), 0, StringTable2.GetText(752663), 0, StringTable2.GetText(752663), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(713704), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(735577), 0, StringTable2.GetText(735577), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                ' The RatioInterval blocks work like the DiffInterval blocks in model 1: each
                ' one's Active flag enables its own row. The first two labels are the same table
                ' entries used in model 1.
                FormatConstraintLimits(Pass.RatioInterval1.Active, 0, StringTable2.GetText(668061), Pass.RatioInterval1.CI, Pass.RatioFormat, Counter, he)
                FormatConstraintLimits(Pass.RatioInterval2.Active, 0, StringTable2.GetText(1088807), Pass.RatioInterval2.CI, Pass.RatioFormat, Counter, he)
                ' Five RatioLimits rows, all gated by ShowLimits. Unlike model 1, every one passes
                ' 0 as the second argument.
                FormatConstraintLimits(Pass.ShowLimits, 0, StringTable2.GetText(1089246), Pass.RatioLimits1, Pass.RatioFormat, Counter, he)
                FormatConstraintLimits(Pass.ShowLimits, 0, StringTable2.GetText(1089299), Pass.RatioLimits2, Pass.RatioFormat, Counter, he)
                FormatConstraintLimits(Pass.ShowLimits, 0, StringTable2.GetText(1088958), Pass.RatioLimits3, Pass.RatioFormat, Counter, he)
                FormatConstraintLimits(Pass.ShowLimits, 0, StringTable2.GetText(1089352), Pass.RatioLimits4, Pass.RatioFormat, Counter, he)
                FormatConstraintLimits(Pass.ShowLimits, 0, StringTable2.GetText(1089385), Pass.RatioLimits5, Pass.RatioFormat, Counter, he)
                ' Builds the risk-ratio row by hand from Pass.Summary. When Table.Measure21 and
                ' Table.Measure23 are both zero, only the value is taken from the summary and both
                ' limits become -1.7E+308. If either is nonzero, both stored limits are used. For
                ' example, Measure21 = 0 and Measure23 = 4 takes the Else branch.
                If Pass.Table.Measure21 = 0 And Pass.Table.Measure23 = 0 Then
                    ConLim.Value = Pass.Summary.RiskRatio
                    ConLim.Lower = -1.7E+308
                    ConLim.Upper = -1.7E+308
                Else
                    ConLim.Value = Pass.Summary.RiskRatio
                    ConLim.Lower = Pass.Summary.RiskRatioLower
                    ConLim.Upper = Pass.Summary.RiskRatioUpper
                End If
                ' The row uses ShowLimits as its enable argument and the ConLim built just above,
                ' so this call must stay after the If block that fills it.
                FormatConstraintLimits(Pass.ShowLimits, 0, StringTable2.GetText(670122), ConLim, Pass.RatioFormat, Counter, he)
                ' The bootstrap ratio values are exponentiated before they are printed. The check
                ' compares the exponentiated value with its exponentiated limits; because Exp is
                ' increasing, it passes exactly when r.Value lies between LCL(1) and UCL(1). For
                ' example, Value 0.2, LCL -0.1 and UCL 0.5 pass and print about 1.221, 0.905 and
                ' 1.649. A Value of 0.7 with the same limits fails and takes the Else branch.
                If Boot.Active <> 0 Then
                    If System.Math.Exp(Boot.P2B.r.Value) >= System.Math.Exp(Boot.P2B.r.LCL(1)) And System.Math.Exp(Boot.P2B.r.Value) <= System.Math.Exp(Boot.P2B.r.UCL(1)) Then
                        ConLim.Value = System.Math.Exp(Boot.P2B.r.Value)
                        ConLim.Lower = System.Math.Exp(Boot.P2B.r.LCL(1))
                        ConLim.Upper = System.Math.Exp(Boot.P2B.r.UCL(1))
                    Else
                        ' When the bootstrap value falls outside its own limits, all three fields
                        ' become -1.7E+308 and the row is still written, because the
                        ' FormatConstraintLimits call below sits outside this If.
                        ConLim.Value = -1.7E+308
                        ConLim.Lower = -1.7E+308
                        ConLim.Upper = -1.7E+308
                    End If
                    FormatConstraintLimits(CInt(Boot.Active), 0, StringTable2.GetText(668189), ConLim, Pass.RatioFormat, Counter, he)
                End If
            Case 3
                ' Model 3 is the odds-ratio section, with the same title, layout and heading
                ' pattern as models 1 and 2. Every row is formatted with Pass.RatioFormat.
                ReportPrinter.WriteTitle(StringTable2.GetText(1089434), 0, he)
                ReportPrinter.Commit(he)
                ReportPrinter.SetTabStops(Header, 7, 0.5, 3.7, 5, 6.3, 6.5, 6.9, 7, 0, 1, 1, 1, 1, 1, 1)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ReportPrinter.WriteCell(StringTable2.GetText(752663), 0, "", 0, StringTable2.GetText(83975) & Pass.GroupLabel, 0, StringTable2.GetText(84038) & Pass.GroupLabel, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(1086922), 0, StringTable2.GetText(756746), 0, StringTable2.GetText(752663), 0, StringTable2.GetText(752663), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(713704), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(735577), 0, StringTable2.GetText(735577), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                ' The enable argument here is the sum ShowOddsLimits + ShowLimits, so the row can
                ' appear when either setting is on. With 0/1 settings, 0 + 1 gives 1 and 1 + 1
                ' gives 2. Its limits come ready-made from Pass.Summary.OddsLimits1.
                FormatConstraintLimits(Pass.ShowOddsLimits + Pass.ShowLimits, 1, StringTable2.GetText(1089531), Pass.Summary.OddsLimits1, Pass.RatioFormat, Counter, he)
                FormatConstraintLimits(Pass.ShowLimits, 0, StringTable2.GetText(1088844), Pass.OddsIntervalLimits1, Pass.RatioFormat, Counter, he)
                FormatConstraintLimits(Pass.ShowLimits, 0, StringTable2.GetText(1088901), Pass.OddsIntervalLimits2, Pass.RatioFormat, Counter, he)
                ' The odds-ratio row is assembled from three separate Summary fields. Unlike model
                ' 2, this block has no condition: the stored lower and upper limits are always
                ' used.
                ConLim.Value = Pass.Summary.OddsRatio
                ConLim.Lower = Pass.Summary.OddsRatioLower
                ConLim.Upper = Pass.Summary.OddsRatioUpper
                FormatConstraintLimits(Pass.ShowLimits, 0, StringTable2.GetText(670950), ConLim, Pass.RatioFormat, Counter, he)
                ' The remaining four Summary.OddsLimits rows pass 1 as the second argument and are
                ' gated by ShowLimits, like the interval rows above them.
                FormatConstraintLimits(Pass.ShowLimits, 1, StringTable2.GetText(670985), Pass.Summary.OddsLimits2, Pass.RatioFormat, Counter, he)
                FormatConstraintLimits(Pass.ShowLimits, 1, StringTable2.GetText(668879), Pass.Summary.OddsLimits3, Pass.RatioFormat, Counter, he)
                FormatConstraintLimits(Pass.ShowLimits, 1, StringTable2.GetText(671043), Pass.Summary.OddsLimits4, Pass.RatioFormat, Counter, he)
                FormatConstraintLimits(Pass.ShowLimits, 1, StringTable2.GetText(671056), Pass.Summary.OddsLimits5, Pass.RatioFormat, Counter, he)
                ' The bootstrap odds row exponentiates O.Value and the first limit elements just
                ' as model 2 does for r. Here, though, there is no check that the value lies
                ' inside its limits, so the three exponentiated figures are printed as they are. A
                ' stored value of 0 prints as 1.
                If Boot.Active <> 0 Then
                    ConLim.Value = System.Math.Exp(Boot.P2B.O.Value)
                    ConLim.Lower = System.Math.Exp(Boot.P2B.O.LCL(1))
                    ConLim.Upper = System.Math.Exp(Boot.P2B.O.UCL(1))
                    FormatConstraintLimits(CInt(Boot.Active), 0, StringTable2.GetText(668189), ConLim, Pass.RatioFormat, Counter, he)
                End If
            Case 4
                ' Model 4 is the first hypothesis-test section. It prints the title, then one
                ' summary figure, then a heading block and a list of test rows. It is the only
                ' group of branches, together with models 5 and 6, that calls ResolveLabels.
                ReportPrinter.WriteTitle(StringTable2.GetText(1089570), 0, he)
                ' The difference is computed only when both proportions are zero or above. For
                ' example, 0.30 and 0.25 give 0.05. If either proportion is negative, for example
                ' -1, Temp becomes -1.7E+308 and is passed to FormatNumber like any other value.
                If Pass.Summary.Proportion2 >= 0 And Pass.Summary.Proportion1 >= 0 Then
                    Temp = Pass.Summary.Proportion1 - Pass.Summary.Proportion2
                Else
                    Temp = -1.7E+308
                End If
                ' The summary cell is written before Commit, so it is committed together with the
                ' title rather than with the tabbed table below.
                ReportPrinter.WriteCell(StringTable2.GetText(1089710) & FormatHelpers.FormatNumber(Temp, Pass.DiffFormat), 0, he)
                ReportPrinter.Commit(he)
                ' Second tab layout, used by models 4 to 18 and 21 to 23: seven positions from 0.5
                ' to 7.2, with flags 0, 0, 1, 1, 0, 0, 0. The heading rows that follow fill five
                ' cells per row to match it.
                ReportPrinter.SetTabStops(Header, 7, 0.5, 2.5, 4.4, 5.4, 5.7, 6.7, 7.2, 0, 0, 1, 1, 0, 0, 0)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ' Three heading rows of five cells each. The first row leaves its first and fourth
                ' cells empty. The last cell of the second row appends Pass.HeaderSuffix to a
                ' table string.
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(256984), 0, StringTable2.GetText(256984), 0, "", 0, StringTable2.GetText(1089777), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(1008242) & Pass.HeaderSuffix, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(424940), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(1089823), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                ' RejectText and AcceptText are reloaded from the string table in every hypothesis
                ' branch. Any change ResolveLabels made in an earlier call to this method does not
                ' carry over into this section.
                NoteText = ""
                RejectText = StringTable2.GetText(275725)
                AcceptText = StringTable2.GetText(275732)
                ' When Summary.Status is anything other than 1, ResolveLabels receives TestValue1
                ' with the alpha and formats, along with all the label variables. The summary test
                ' row is then considered. When Status is 1, the block is skipped and the
                ' hypothesis rows use the table defaults set just above.
                If Pass.Summary.Status <> 1 Then
                    ResolveLabels(0, Pass.Summary.TestValue1, Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, NoteText, RejectText, AcceptText, LimitText1, LimitText2, LimitText3)
                    ' LimitText1 is cleared after ResolveLabels has filled it, so the first limit
                    ' cell of the row below is always blank, whatever ResolveLabels put there.
                    LimitText1 = ""
                    ' Or is applied to the two integer settings, and a bitwise Or of two integers
                    ' is nonzero exactly when at least one of them is. So the summary test row
                    ' appears if either test list is switched on.
                    If (Pass.ShowTests Or Pass.ShowNullTests) <> 0 Then
                        ReportPrinter.WriteCell(StringTable2.GetText(668565), 0, StringTable2.GetText(423663), 0, LimitText1, 0, LimitText2, 0, LimitText3, 0, he)
                    End If
                End If
                ' The first four rows are gated by ShowNullTests and take their results from
                ' Pass.Hypotheses entries 18, 16, 17 and 21. Each row receives the alpha, the
                ' value and probability formats, and the current RejectText and AcceptText, so any
                ' change ResolveLabels made above reaches every row.
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests, StringTable2.GetText(1089850), StringTable2.GetText(423663), Pass.Hypotheses(18), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests, StringTable2.GetText(1089891), StringTable2.GetText(423663), Pass.Hypotheses(16), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests, StringTable2.GetText(1089934), StringTable2.GetText(423663), Pass.Hypotheses(17), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests, StringTable2.GetText(1089983), StringTable2.GetText(1090014), Pass.Hypotheses(21), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                ' The remaining rows of model 4 are gated by ShowTests and read Hypotheses entries
                ' 4, 5, 1, 8, 13, 9 and 10 in that order. The order of these calls is the order of
                ' the printed rows.
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(668643), StringTable2.GetText(1090045), Pass.Hypotheses(4), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1090072), StringTable2.GetText(1090045), Pass.Hypotheses(5), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(549447), StringTable2.GetText(337202), Pass.Hypotheses(1), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1090117), StringTable2.GetText(337202), Pass.Hypotheses(8), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1078029), StringTable2.GetText(337202), Pass.Hypotheses(13), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(668965), StringTable2.GetText(1090045), Pass.Hypotheses(9), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                ' The second label is built from two table strings around CStr(Pass.AlphaValue).
                ' CStr uses the current culture, so 0.05 can print as "0.05" or as "0,05"
                ' depending on regional settings.
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1090144), StringTable2.GetText(1090193) & CStr(Pass.AlphaValue) & StringTable2.GetText(36886), Pass.Hypotheses(10), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
            Case 5
                ' Model 5 follows model 4 step for step. The differences are that it passes
                ' Summary.TestValue2 to ResolveLabels and uses its own set of Hypotheses entries.
                ReportPrinter.WriteTitle(StringTable2.GetText(1090218), 0, he)
                If Pass.Summary.Proportion2 >= 0 And Pass.Summary.Proportion1 >= 0 Then
                    Temp = Pass.Summary.Proportion1 - Pass.Summary.Proportion2
                Else
                    Temp = -1.7E+308
                End If
                ReportPrinter.WriteCell(StringTable2.GetText(1089710) & FormatHelpers.FormatNumber(Temp, Pass.DiffFormat), 0, he)
                ReportPrinter.Commit(he)
                ReportPrinter.SetTabStops(Header, 7, 0.5, 2.5, 4.4, 5.4, 5.7, 6.7, 7.2, 0, 0, 1, 1, 0, 0, 0)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(256984), 0, StringTable2.GetText(256984), 0, "", 0, StringTable2.GetText(1089777), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(1008242) & Pass.HeaderSuffix, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(424940), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(1089823), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                NoteText = ""
                RejectText = StringTable2.GetText(275725)
                AcceptText = StringTable2.GetText(275732)
                If Pass.Summary.Status <> 1 Then
                    ' Uses TestValue2. Models 4, 5 and 6 each pass a different summary test value
                    ' here: TestValue1, TestValue2 and TestValue3.
                    ResolveLabels(0, Pass.Summary.TestValue2, Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, NoteText, RejectText, AcceptText, LimitText1, LimitText2, LimitText3)
                    LimitText1 = ""
                    If (Pass.ShowTests Or Pass.ShowNullTests) <> 0 Then
                        ReportPrinter.WriteCell(StringTable2.GetText(668565), 0, StringTable2.GetText(423663), 0, LimitText1, 0, LimitText2, 0, LimitText3, 0, he)
                    End If
                End If
                ' The first row's enable argument is ShowTests + ShowNullTests, so it appears
                ' under either setting. With 0/1 settings, 1 + 0 gives 1. It reads Hypotheses(20).
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests + Pass.ShowNullTests, StringTable2.GetText(1090378), StringTable2.GetText(423663), Pass.Hypotheses(20), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests, StringTable2.GetText(1089983), StringTable2.GetText(1090014), Pass.Hypotheses(22), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                ' The rows after the null-test row are gated by ShowTests and read entries 2, 6,
                ' 14 and 11. The last row again builds its label around CStr(Pass.AlphaValue).
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(549447), StringTable2.GetText(337202), Pass.Hypotheses(2), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1090117), StringTable2.GetText(337202), Pass.Hypotheses(6), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1078029), StringTable2.GetText(337202), Pass.Hypotheses(14), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1090144), StringTable2.GetText(1090193) & CStr(Pass.AlphaValue) & StringTable2.GetText(36886), Pass.Hypotheses(11), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
            Case 6
                ' Model 6 has the same structure as models 4 and 5. It uses TestValue3 and
                ' Hypotheses entries 19, 23, 3, 7, 15 and 12.
                ReportPrinter.WriteTitle(StringTable2.GetText(1090401), 0, he)
                If Pass.Summary.Proportion2 >= 0 And Pass.Summary.Proportion1 >= 0 Then
                    Temp = Pass.Summary.Proportion1 - Pass.Summary.Proportion2
                Else
                    Temp = -1.7E+308
                End If
                ReportPrinter.WriteCell(StringTable2.GetText(1089710) & FormatHelpers.FormatNumber(Temp, Pass.DiffFormat), 0, he)
                ReportPrinter.Commit(he)
                ReportPrinter.SetTabStops(Header, 7, 0.5, 2.5, 4.4, 5.4, 5.7, 6.7, 7.2, 0, 0, 1, 1, 0, 0, 0)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(256984), 0, StringTable2.GetText(256984), 0, "", 0, StringTable2.GetText(1089777), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(1008242) & Pass.HeaderSuffix, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(424940), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(1089823), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                NoteText = ""
                RejectText = StringTable2.GetText(275725)
                AcceptText = StringTable2.GetText(275732)
                If Pass.Summary.Status <> 1 Then
                    ResolveLabels(0, Pass.Summary.TestValue3, Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, NoteText, RejectText, AcceptText, LimitText1, LimitText2, LimitText3)
                    LimitText1 = ""
                    If (Pass.ShowTests Or Pass.ShowNullTests) <> 0 Then
                        ReportPrinter.WriteCell(StringTable2.GetText(668565), 0, StringTable2.GetText(423663), 0, LimitText1, 0, LimitText2, 0, LimitText3, 0, he)
                    End If
                End If
                ' Writes ShowNullTests + ShowTests in the opposite order to model 5. Addition
                ' gives the same sum either way, so both branches enable their first row under the
                ' same conditions.
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests + Pass.ShowTests, StringTable2.GetText(1090378), StringTable2.GetText(423663), Pass.Hypotheses(19), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests, StringTable2.GetText(1089983), StringTable2.GetText(1090014), Pass.Hypotheses(23), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(549447), StringTable2.GetText(337202), Pass.Hypotheses(3), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1090117), StringTable2.GetText(337202), Pass.Hypotheses(7), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1078029), StringTable2.GetText(337202), Pass.Hypotheses(15), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1090144), StringTable2.GetText(1090193) & CStr(Pass.AlphaValue) & StringTable2.GetText(36886), Pass.Hypotheses(12), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
            Case 7
                ReportPrinter.WriteTitle(StringTable2.GetText(1090561), 0, he)
                ' Model 7 is the first ratio test section. Unlike the difference checks, this one
                ' needs Proportion2 strictly above zero, which rules out division by zero. For
                ' example, 0.30 / 0.25 gives 1.2. A Proportion2 of 0 gives -1.7E+308.
                If Pass.Summary.Proportion2 > 0 And Pass.Summary.Proportion1 >= 0 Then
                    Temp = Pass.Summary.Proportion1 / Pass.Summary.Proportion2
                Else
                    Temp = -1.7E+308
                End If
                ' Ratios are formatted with Pass.ValueFormat, while the difference sections use
                ' Pass.DiffFormat for the same summary cell. A different table string is used as
                ' the label.
                ReportPrinter.WriteCell(StringTable2.GetText(1090699) & FormatHelpers.FormatNumber(Temp, Pass.ValueFormat), 0, he)
                ReportPrinter.Commit(he)
                ReportPrinter.SetTabStops(Header, 7, 0.5, 2.5, 4.4, 5.4, 5.7, 6.7, 7.2, 0, 0, 1, 1, 0, 0, 0)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(256984), 0, StringTable2.GetText(256984), 0, "", 0, StringTable2.GetText(1089777), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(1008242) & Pass.HeaderSuffix, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(424940), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(1089823), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                NoteText = ""
                RejectText = StringTable2.GetText(275725)
                AcceptText = StringTable2.GetText(275732)
                ' Models 7, 8 and 9 do not call ResolveLabels and write only two rows: one gated
                ' by ShowNullTests and one by ShowTests. Model 7 reads Hypotheses 21 and 1, the
                ' same entries that model 4 prints.
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests, StringTable2.GetText(1089983), StringTable2.GetText(1090014), Pass.Hypotheses(21), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(549447), StringTable2.GetText(337202), Pass.Hypotheses(1), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
            Case 8
                ' Model 8 repeats model 7 and reads Hypotheses 22 and 2, entries that model 5 also
                ' prints.
                ReportPrinter.WriteTitle(StringTable2.GetText(1090756), 0, he)
                If Pass.Summary.Proportion2 > 0 And Pass.Summary.Proportion1 >= 0 Then
                    Temp = Pass.Summary.Proportion1 / Pass.Summary.Proportion2
                Else
                    Temp = -1.7E+308
                End If
                ReportPrinter.WriteCell(StringTable2.GetText(1090699) & FormatHelpers.FormatNumber(Temp, Pass.ValueFormat), 0, he)
                ReportPrinter.Commit(he)
                ReportPrinter.SetTabStops(Header, 7, 0.5, 2.5, 4.4, 5.4, 5.7, 6.7, 7.2, 0, 0, 1, 1, 0, 0, 0)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(256984), 0, StringTable2.GetText(256984), 0, "", 0, StringTable2.GetText(1089777), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(1008242) & Pass.HeaderSuffix, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(424940), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(1089823), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                NoteText = ""
                RejectText = StringTable2.GetText(275725)
                AcceptText = StringTable2.GetText(275732)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests, StringTable2.GetText(1089983), StringTable2.GetText(1090014), Pass.Hypotheses(22), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(549447), StringTable2.GetText(337202), Pass.Hypotheses(2), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
            Case 9
                ' Model 9 repeats model 7 and reads Hypotheses 23 and 3, entries that model 6 also
                ' prints.
                ReportPrinter.WriteTitle(StringTable2.GetText(1090916), 0, he)
                If Pass.Summary.Proportion2 > 0 And Pass.Summary.Proportion1 >= 0 Then
                    Temp = Pass.Summary.Proportion1 / Pass.Summary.Proportion2
                Else
                    Temp = -1.7E+308
                End If
                ReportPrinter.WriteCell(StringTable2.GetText(1090699) & FormatHelpers.FormatNumber(Temp, Pass.ValueFormat), 0, he)
                ReportPrinter.Commit(he)
                ReportPrinter.SetTabStops(Header, 7, 0.5, 2.5, 4.4, 5.4, 5.7, 6.7, 7.2, 0, 0, 1, 1, 0, 0, 0)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(256984), 0, StringTable2.GetText(256984), 0, "", 0, StringTable2.GetText(1089777), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(1008242) & Pass.HeaderSuffix, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(424940), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(1089823), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                NoteText = ""
                RejectText = StringTable2.GetText(275725)
                AcceptText = StringTable2.GetText(275732)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests, StringTable2.GetText(1089983), StringTable2.GetText(1090014), Pass.Hypotheses(23), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(549447), StringTable2.GetText(337202), Pass.Hypotheses(3), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
            Case 10
                ' Model 10 prints an odds ratio computed from the two proportions, under the same
                ' Proportion2 > 0 guard used for ratios.
                ReportPrinter.WriteTitle(StringTable2.GetText(1091076), 0, he)
                If Pass.Summary.Proportion2 > 0 And Pass.Summary.Proportion1 >= 0 Then
                    ' Each proportion is turned into p / (1 - p), and the first result is divided
                    ' by the second. For example, 0.5 gives 0.5 / 0.5 = 1 and 0.25 gives 0.25 /
                    ' 0.75 = 0.3333, so Temp = 1 / 0.3333 = 3. The guard does not test either
                    ' proportion against 1.
                    Temp = Pass.Summary.Proportion1 / (1.0R - Pass.Summary.Proportion1) / (Pass.Summary.Proportion2 / (1.0R - Pass.Summary.Proportion2))
                Else
                    Temp = -1.7E+308
                End If
                ReportPrinter.WriteCell(StringTable2.GetText(1091256) & FormatHelpers.FormatNumber(Temp, Pass.ValueFormat), 0, he)
                ReportPrinter.Commit(he)
                ReportPrinter.SetTabStops(Header, 7, 0.5, 2.5, 4.4, 5.4, 5.7, 6.7, 7.2, 0, 0, 1, 1, 0, 0, 0)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(256984), 0, StringTable2.GetText(256984), 0, "", 0, StringTable2.GetText(1089777), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(1008242) & Pass.HeaderSuffix, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(424940), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(1089823), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                NoteText = ""
                RejectText = StringTable2.GetText(275725)
                AcceptText = StringTable2.GetText(275732)
                ' The first row is enabled by the sum of the two settings and reads
                ' Hypotheses(32). The next two are gated by ShowTests and read entries 24 and 27.
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests + Pass.ShowNullTests, StringTable2.GetText(668061), StringTable2.GetText(423663), Pass.Hypotheses(32), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1091335), StringTable2.GetText(337202), Pass.Hypotheses(24), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(668879), StringTable2.GetText(337202), Pass.Hypotheses(27), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
            Case 11
                ' Model 11 repeats model 10 and reads Hypotheses entries 31, 25 and 28.
                ReportPrinter.WriteTitle(StringTable2.GetText(1091364), 0, he)
                If Pass.Summary.Proportion2 > 0 And Pass.Summary.Proportion1 >= 0 Then
                    Temp = Pass.Summary.Proportion1 / (1.0R - Pass.Summary.Proportion1) / (Pass.Summary.Proportion2 / (1.0R - Pass.Summary.Proportion2))
                Else
                    Temp = -1.7E+308
                End If
                ReportPrinter.WriteCell(StringTable2.GetText(1091256) & FormatHelpers.FormatNumber(Temp, Pass.ValueFormat), 0, he)
                ReportPrinter.Commit(he)
                ReportPrinter.SetTabStops(Header, 7, 0.5, 2.5, 4.4, 5.4, 5.7, 6.7, 7.2, 0, 0, 1, 1, 0, 0, 0)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(256984), 0, StringTable2.GetText(256984), 0, "", 0, StringTable2.GetText(1089777), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(1008242) & Pass.HeaderSuffix, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(424940), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(1089823), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                NoteText = ""
                RejectText = StringTable2.GetText(275725)
                AcceptText = StringTable2.GetText(275732)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests + Pass.ShowNullTests, StringTable2.GetText(668061), StringTable2.GetText(423663), Pass.Hypotheses(31), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1091335), StringTable2.GetText(337202), Pass.Hypotheses(25), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(668879), StringTable2.GetText(337202), Pass.Hypotheses(28), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
            Case 12
                ' Model 12 repeats model 10 and reads Hypotheses entries 30, 26 and 29.
                ReportPrinter.WriteTitle(StringTable2.GetText(1091566), 0, he)
                If Pass.Summary.Proportion2 > 0 And Pass.Summary.Proportion1 >= 0 Then
                    Temp = Pass.Summary.Proportion1 / (1.0R - Pass.Summary.Proportion1) / (Pass.Summary.Proportion2 / (1.0R - Pass.Summary.Proportion2))
                Else
                    Temp = -1.7E+308
                End If
                ReportPrinter.WriteCell(StringTable2.GetText(1091256) & FormatHelpers.FormatNumber(Temp, Pass.ValueFormat), 0, he)
                ReportPrinter.Commit(he)
                ReportPrinter.SetTabStops(Header, 7, 0.5, 2.5, 4.4, 5.4, 5.7, 6.7, 7.2, 0, 0, 1, 1, 0, 0, 0)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(256984), 0, StringTable2.GetText(256984), 0, "", 0, StringTable2.GetText(1089777), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(1008242) & Pass.HeaderSuffix, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(424940), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(1089823), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                NoteText = ""
                RejectText = StringTable2.GetText(275725)
                AcceptText = StringTable2.GetText(275732)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests + Pass.ShowNullTests, StringTable2.GetText(668061), StringTable2.GetText(423663), Pass.Hypotheses(30), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1091335), StringTable2.GetText(337202), Pass.Hypotheses(26), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(668879), StringTable2.GetText(337202), Pass.Hypotheses(29), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
            Case 13
                ' In models 13 to 15 the title itself contains Pass.DiffMargin, formatted twice
                ' with DiffFormat, between table strings. Changing the margin therefore changes
                ' the title text as well as the test rows.
                ReportPrinter.WriteTitle(StringTable2.GetText(1091768) & FormatHelpers.FormatNumber(Pass.DiffMargin, Pass.DiffFormat) & StringTable2.GetText(1091861) & FormatHelpers.FormatNumber(Pass.DiffMargin, Pass.DiffFormat) & StringTable2.GetText(36886), 0, he)
                If Pass.Summary.Proportion2 >= 0 And Pass.Summary.Proportion1 >= 0 Then
                    Temp = Pass.Summary.Proportion1 - Pass.Summary.Proportion2
                Else
                    Temp = -1.7E+308
                End If
                ReportPrinter.WriteCell(StringTable2.GetText(1089710) & FormatHelpers.FormatNumber(Temp, Pass.DiffFormat), 0, he)
                ReportPrinter.Commit(he)
                ReportPrinter.SetTabStops(Header, 7, 0.5, 2.5, 4.4, 5.4, 5.7, 6.7, 7.2, 0, 0, 1, 1, 0, 0, 0)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(256984), 0, StringTable2.GetText(256984), 0, "", 0, StringTable2.GetText(1089777), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(1008242) & Pass.HeaderSuffix, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(424940), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(1089823), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                NoteText = ""
                RejectText = StringTable2.GetText(275725)
                AcceptText = StringTable2.GetText(275732)
                ' Each of these three rows is enabled by the product ShowNullTests *
                ' DiffTestFlagN. A product is zero whenever either factor is zero, so the row
                ' appears only when both settings are nonzero. For example, 1 * 0 gives 0 and the
                ' row is skipped.
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.DiffTestFlag1, StringTable2.GetText(1091908), StringTable2.GetText(1090014), Pass.Hypotheses(43), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.DiffTestFlag2, StringTable2.GetText(1091965), StringTable2.GetText(1090014), Pass.Hypotheses(69), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.DiffTestFlag3, StringTable2.GetText(1092022), StringTable2.GetText(1090014), Pass.Hypotheses(70), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                ' Three ShowTests rows follow, reading Hypotheses 41, 49 and 55. Their labels
                ' reuse table entries that model 1 uses for its limit rows.
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1088844), StringTable2.GetText(337202), Pass.Hypotheses(41), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1088901), StringTable2.GetText(337202), Pass.Hypotheses(49), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1092059), StringTable2.GetText(337202), Pass.Hypotheses(55), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
            Case 14
                ' Model 14 has the same shape as model 13. It reads Hypotheses 39, 65, 66, 37, 50
                ' and 56.
                ReportPrinter.WriteTitle(StringTable2.GetText(1092096) & FormatHelpers.FormatNumber(Pass.DiffMargin, Pass.DiffFormat) & StringTable2.GetText(1092213) & FormatHelpers.FormatNumber(Pass.DiffMargin, Pass.DiffFormat) & StringTable2.GetText(36886), 0, he)
                If Pass.Summary.Proportion2 >= 0 And Pass.Summary.Proportion1 >= 0 Then
                    Temp = Pass.Summary.Proportion1 - Pass.Summary.Proportion2
                Else
                    Temp = -1.7E+308
                End If
                ReportPrinter.WriteCell(StringTable2.GetText(1089710) & FormatHelpers.FormatNumber(Temp, Pass.DiffFormat), 0, he)
                ReportPrinter.Commit(he)
                ReportPrinter.SetTabStops(Header, 7, 0.5, 2.5, 4.4, 5.4, 5.7, 6.7, 7.2, 0, 0, 1, 1, 0, 0, 0)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(256984), 0, StringTable2.GetText(256984), 0, "", 0, StringTable2.GetText(1089777), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(1008242) & Pass.HeaderSuffix, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(424940), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(1089823), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                NoteText = ""
                RejectText = StringTable2.GetText(275725)
                AcceptText = StringTable2.GetText(275732)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.DiffTestFlag1, StringTable2.GetText(1091908), StringTable2.GetText(1090014), Pass.Hypotheses(39), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.DiffTestFlag2, StringTable2.GetText(1091965), StringTable2.GetText(1090014), Pass.Hypotheses(65), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.DiffTestFlag3, StringTable2.GetText(1092022), StringTable2.GetText(1090014), Pass.Hypotheses(66), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1088844), StringTable2.GetText(337202), Pass.Hypotheses(37), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1088901), StringTable2.GetText(337202), Pass.Hypotheses(50), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1092059), StringTable2.GetText(337202), Pass.Hypotheses(56), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
            Case 15
                ' Model 15 has the same shape as model 13. It reads Hypotheses 35, 61, 62, 33, 51
                ' and 57.
                ReportPrinter.WriteTitle(StringTable2.GetText(1092258) & FormatHelpers.FormatNumber(Pass.DiffMargin, Pass.DiffFormat) & StringTable2.GetText(1092375) & FormatHelpers.FormatNumber(Pass.DiffMargin, Pass.DiffFormat) & StringTable2.GetText(36886), 0, he)
                If Pass.Summary.Proportion2 >= 0 And Pass.Summary.Proportion1 >= 0 Then
                    Temp = Pass.Summary.Proportion1 - Pass.Summary.Proportion2
                Else
                    Temp = -1.7E+308
                End If
                ReportPrinter.WriteCell(StringTable2.GetText(1089710) & FormatHelpers.FormatNumber(Temp, Pass.DiffFormat), 0, he)
                ReportPrinter.Commit(he)
                ReportPrinter.SetTabStops(Header, 7, 0.5, 2.5, 4.4, 5.4, 5.7, 6.7, 7.2, 0, 0, 1, 1, 0, 0, 0)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(256984), 0, StringTable2.GetText(256984), 0, "", 0, StringTable2.GetText(1089777), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(1008242) & Pass.HeaderSuffix, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(424940), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(1089823), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                NoteText = ""
                RejectText = StringTable2.GetText(275725)
                AcceptText = StringTable2.GetText(275732)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.DiffTestFlag1, StringTable2.GetText(1091908), StringTable2.GetText(1090014), Pass.Hypotheses(35), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.DiffTestFlag2, StringTable2.GetText(1091965), StringTable2.GetText(1090014), Pass.Hypotheses(61), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.DiffTestFlag3, StringTable2.GetText(1092022), StringTable2.GetText(1090014), Pass.Hypotheses(62), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1088844), StringTable2.GetText(337202), Pass.Hypotheses(33), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1088901), StringTable2.GetText(337202), Pass.Hypotheses(51), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1092059), StringTable2.GetText(337202), Pass.Hypotheses(57), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
            Case 16
                ' Models 16 to 18 are the ratio counterparts of 13 to 15. Pass.RatioMargin appears
                ' twice in the title, formatted with ValueFormat, and the summary cell uses the
                ' strict Proportion2 > 0 guard.
                ReportPrinter.WriteTitle(StringTable2.GetText(1092420) & FormatHelpers.FormatNumber(Pass.RatioMargin, Pass.ValueFormat) & StringTable2.GetText(1092503) & FormatHelpers.FormatNumber(Pass.RatioMargin, Pass.ValueFormat) & StringTable2.GetText(36886), 0, he)
                If Pass.Summary.Proportion2 > 0 And Pass.Summary.Proportion1 >= 0 Then
                    Temp = Pass.Summary.Proportion1 / Pass.Summary.Proportion2
                Else
                    Temp = -1.7E+308
                End If
                ReportPrinter.WriteCell(StringTable2.GetText(1090699) & FormatHelpers.FormatNumber(Temp, Pass.ValueFormat), 0, he)
                ReportPrinter.Commit(he)
                ReportPrinter.SetTabStops(Header, 7, 0.5, 2.5, 4.4, 5.4, 5.7, 6.7, 7.2, 0, 0, 1, 1, 0, 0, 0)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(256984), 0, StringTable2.GetText(256984), 0, "", 0, StringTable2.GetText(1089777), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(1008242) & Pass.HeaderSuffix, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(424940), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(1089823), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                NoteText = ""
                RejectText = StringTable2.GetText(275725)
                AcceptText = StringTable2.GetText(275732)
                ' These null rows are gated by the product of ShowNullTests and RatioTestFlag1, 2
                ' and 3. In model 16 they read Hypotheses 71, 44 and 72, followed by ShowTests
                ' rows for 52, 42 and 58.
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.RatioTestFlag1, StringTable2.GetText(1091908), StringTable2.GetText(1090014), Pass.Hypotheses(71), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.RatioTestFlag2, StringTable2.GetText(1091965), StringTable2.GetText(1090014), Pass.Hypotheses(44), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.RatioTestFlag3, StringTable2.GetText(1092022), StringTable2.GetText(1090014), Pass.Hypotheses(72), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1088844), StringTable2.GetText(337202), Pass.Hypotheses(52), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1088901), StringTable2.GetText(337202), Pass.Hypotheses(42), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1092059), StringTable2.GetText(337202), Pass.Hypotheses(58), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
            Case 17
                ' Model 17 mirrors model 16 and reads Hypotheses 67, 40, 68, 53, 38 and 59.
                ReportPrinter.WriteTitle(StringTable2.GetText(1092550) & FormatHelpers.FormatNumber(Pass.RatioMargin, Pass.ValueFormat) & StringTable2.GetText(1092657) & FormatHelpers.FormatNumber(Pass.RatioMargin, Pass.ValueFormat) & StringTable2.GetText(36886), 0, he)
                If Pass.Summary.Proportion2 > 0 And Pass.Summary.Proportion1 >= 0 Then
                    Temp = Pass.Summary.Proportion1 / Pass.Summary.Proportion2
                Else
                    Temp = -1.7E+308
                End If
                ReportPrinter.WriteCell(StringTable2.GetText(1090699) & FormatHelpers.FormatNumber(Temp, Pass.ValueFormat), 0, he)
                ReportPrinter.Commit(he)
                ReportPrinter.SetTabStops(Header, 7, 0.5, 2.5, 4.4, 5.4, 5.7, 6.7, 7.2, 0, 0, 1, 1, 0, 0, 0)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(256984), 0, StringTable2.GetText(256984), 0, "", 0, StringTable2.GetText(1089777), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(1008242) & Pass.HeaderSuffix, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(424940), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(1089823), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                NoteText = ""
                RejectText = StringTable2.GetText(275725)
                AcceptText = StringTable2.GetText(275732)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.RatioTestFlag1, StringTable2.GetText(1091908), StringTable2.GetText(1090014), Pass.Hypotheses(67), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.RatioTestFlag2, StringTable2.GetText(1091965), StringTable2.GetText(1090014), Pass.Hypotheses(40), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.RatioTestFlag3, StringTable2.GetText(1092022), StringTable2.GetText(1090014), Pass.Hypotheses(68), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1088844), StringTable2.GetText(337202), Pass.Hypotheses(53), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1088901), StringTable2.GetText(337202), Pass.Hypotheses(38), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1092059), StringTable2.GetText(337202), Pass.Hypotheses(59), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
            Case 18
                ' Model 18 mirrors model 16 and reads Hypotheses 63, 36, 64, 54, 34 and 60.
                ReportPrinter.WriteTitle(StringTable2.GetText(1092702) & FormatHelpers.FormatNumber(Pass.RatioMargin, Pass.ValueFormat) & StringTable2.GetText(1092809) & FormatHelpers.FormatNumber(Pass.RatioMargin, Pass.ValueFormat) & StringTable2.GetText(36886), 0, he)
                If Pass.Summary.Proportion2 > 0 And Pass.Summary.Proportion1 >= 0 Then
                    Temp = Pass.Summary.Proportion1 / Pass.Summary.Proportion2
                Else
                    Temp = -1.7E+308
                End If
                ReportPrinter.WriteCell(StringTable2.GetText(1090699) & FormatHelpers.FormatNumber(Temp, Pass.ValueFormat), 0, he)
                ReportPrinter.Commit(he)
                ReportPrinter.SetTabStops(Header, 7, 0.5, 2.5, 4.4, 5.4, 5.7, 6.7, 7.2, 0, 0, 1, 1, 0, 0, 0)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(256984), 0, StringTable2.GetText(256984), 0, "", 0, StringTable2.GetText(1089777), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(1008242) & Pass.HeaderSuffix, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(424940), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(1089823), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                NoteText = ""
                RejectText = StringTable2.GetText(275725)
                AcceptText = StringTable2.GetText(275732)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.RatioTestFlag1, StringTable2.GetText(1091908), StringTable2.GetText(1090014), Pass.Hypotheses(63), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.RatioTestFlag2, StringTable2.GetText(1091965), StringTable2.GetText(1090014), Pass.Hypotheses(36), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.RatioTestFlag3, StringTable2.GetText(1092022), StringTable2.GetText(1090014), Pass.Hypotheses(64), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1088844), StringTable2.GetText(337202), Pass.Hypotheses(54), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1088901), StringTable2.GetText(337202), Pass.Hypotheses(34), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1092059), StringTable2.GetText(337202), Pass.Hypotheses(60), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
            Case 19
                ' Model 19 places two separate bounds in the title, DiffMarginLower and
                ' DiffMarginUpper, both formatted with DiffFormat. It ends the title with a
                ' different closing table string from the single-margin models.
                ReportPrinter.WriteTitle(StringTable2.GetText(1092854) & FormatHelpers.FormatNumber(Pass.DiffMarginLower, Pass.DiffFormat) & StringTable2.GetText(1092951) & FormatHelpers.FormatNumber(Pass.DiffMarginUpper, Pass.DiffFormat) & StringTable2.GetText(1092980), 0, he)
                If Pass.Summary.Proportion2 >= 0 And Pass.Summary.Proportion1 >= 0 Then
                    Temp = Pass.Summary.Proportion1 - Pass.Summary.Proportion2
                Else
                    Temp = -1.7E+308
                End If
                ReportPrinter.WriteCell(StringTable2.GetText(1089710) & FormatHelpers.FormatNumber(Temp, Pass.DiffFormat), 0, he)
                ReportPrinter.Commit(he)
                ' Third tab layout, shared by models 19, 20 and 24: seven positions from 0.5 to
                ' 6.1 with flags 0, 1, 1, 1, 1, 1, 0. The heading rows below fill seven cells per
                ' row to match, instead of five.
                ReportPrinter.SetTabStops(Header, 7, 0.5, 2.4, 3.3, 4.2, 5.1, 6.0R, 6.1, 0, 1, 1, 1, 1, 1, 0)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ' The seven-cell headings repeat table entries in pairs, so the two bounds each
                ' get a matching pair of columns.
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(1093029), 0, StringTable2.GetText(1093029), 0, StringTable2.GetText(1093050), 0, StringTable2.GetText(1093050), 0, "", 0, StringTable2.GetText(1089777), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(1008242) & Pass.HeaderSuffix, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(1089823), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                NoteText = ""
                RejectText = StringTable2.GetText(275725)
                AcceptText = StringTable2.GetText(275732)
                ' Three null rows are gated by products with DiffTestFlag1 to 3 and read
                ' Hypotheses 47, 75 and 76. Three ShowTests rows follow, reading 45, 73 and 74.
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.DiffTestFlag1, StringTable2.GetText(1093071), StringTable2.GetText(1090014), Pass.Hypotheses(47), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.DiffTestFlag2, StringTable2.GetText(1093098), StringTable2.GetText(1090014), Pass.Hypotheses(75), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.DiffTestFlag3, StringTable2.GetText(1093125), StringTable2.GetText(1090014), Pass.Hypotheses(76), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1093152), StringTable2.GetText(337202), Pass.Hypotheses(45), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1093179), StringTable2.GetText(337202), Pass.Hypotheses(73), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1093206), StringTable2.GetText(337202), Pass.Hypotheses(74), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
            Case 20
                ' Model 20 is the ratio counterpart of model 19. Its bounds are RatioMarginLower
                ' and RatioMarginUpper, formatted with RatioFormat, and the summary cell uses the
                ' strict ratio guard.
                ReportPrinter.WriteTitle(StringTable2.GetText(1093233) & FormatHelpers.FormatNumber(Pass.RatioMarginLower, Pass.RatioFormat) & StringTable2.GetText(1093320) & FormatHelpers.FormatNumber(Pass.RatioMarginUpper, Pass.RatioFormat) & StringTable2.GetText(1092980), 0, he)
                If Pass.Summary.Proportion2 > 0 And Pass.Summary.Proportion1 >= 0 Then
                    Temp = Pass.Summary.Proportion1 / Pass.Summary.Proportion2
                Else
                    Temp = -1.7E+308
                End If
                ReportPrinter.WriteCell(StringTable2.GetText(1090699) & FormatHelpers.FormatNumber(Temp, Pass.ValueFormat), 0, he)
                ReportPrinter.Commit(he)
                ReportPrinter.SetTabStops(Header, 7, 0.5, 2.4, 3.3, 4.2, 5.1, 6.0R, 6.1, 0, 1, 1, 1, 1, 1, 0)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(1093029), 0, StringTable2.GetText(1093029), 0, StringTable2.GetText(1093050), 0, StringTable2.GetText(1093050), 0, "", 0, StringTable2.GetText(1089777), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(1008242) & Pass.HeaderSuffix, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(1089823), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                NoteText = ""
                RejectText = StringTable2.GetText(275725)
                AcceptText = StringTable2.GetText(275732)
                ' Gated by RatioTestFlag1 to 3. This model reads Hypotheses 79, 48, 80, 77, 46 and
                ' 78.
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.RatioTestFlag1, StringTable2.GetText(1093071), StringTable2.GetText(1090014), Pass.Hypotheses(79), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.RatioTestFlag2, StringTable2.GetText(1093098), StringTable2.GetText(1090014), Pass.Hypotheses(48), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.RatioTestFlag3, StringTable2.GetText(1093125), StringTable2.GetText(1090014), Pass.Hypotheses(80), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1093152), StringTable2.GetText(337202), Pass.Hypotheses(77), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1093179), StringTable2.GetText(337202), Pass.Hypotheses(46), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1093206), StringTable2.GetText(337202), Pass.Hypotheses(78), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
            Case 21
                ' Models 21 to 23 are odds-ratio margin sections. OddsMargin appears twice in the
                ' title with ValueFormat.
                ReportPrinter.WriteTitle(StringTable2.GetText(1093349) & FormatHelpers.FormatNumber(Pass.OddsMargin, Pass.ValueFormat) & StringTable2.GetText(1093479) & FormatHelpers.FormatNumber(Pass.OddsMargin, Pass.ValueFormat) & StringTable2.GetText(36886), 0, he)
                ' The guard checks the proportions, but when it passes the printed figure is the
                ' stored Summary.OddsRatio rather than being recomputed as in models 10 to 12. A
                ' Proportion2 of 0 still forces -1.7E+308.
                If Pass.Summary.Proportion2 > 0 And Pass.Summary.Proportion1 >= 0 Then
                    Temp = Pass.Summary.OddsRatio
                Else
                    Temp = -1.7E+308
                End If
                ReportPrinter.WriteCell(StringTable2.GetText(1091256) & FormatHelpers.FormatNumber(Temp, Pass.ValueFormat), 0, he)
                ReportPrinter.Commit(he)
                ReportPrinter.SetTabStops(Header, 7, 0.5, 2.5, 4.4, 5.4, 5.7, 6.7, 7.2, 0, 0, 1, 1, 0, 0, 0)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(256984), 0, StringTable2.GetText(256984), 0, "", 0, StringTable2.GetText(1089777), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(1008242) & Pass.HeaderSuffix, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(424940), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(1089823), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                NoteText = ""
                RejectText = StringTable2.GetText(275725)
                AcceptText = StringTable2.GetText(275732)
                ' Only two null rows are written here, gated by OddsTestFlag1 and 2, plus two
                ' ShowTests rows. Model 21 reads Hypotheses 95, 96, 85 and 86.
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.OddsTestFlag1, StringTable2.GetText(1091908), StringTable2.GetText(1090014), Pass.Hypotheses(95), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.OddsTestFlag2, StringTable2.GetText(1091965), StringTable2.GetText(1090014), Pass.Hypotheses(96), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1088844), StringTable2.GetText(337202), Pass.Hypotheses(85), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1088901), StringTable2.GetText(337202), Pass.Hypotheses(86), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
            Case 22
                ' Model 22 mirrors model 21 and reads Hypotheses 93, 94, 83 and 84.
                ReportPrinter.WriteTitle(StringTable2.GetText(1093536) & FormatHelpers.FormatNumber(Pass.OddsMargin, Pass.ValueFormat) & StringTable2.GetText(1093666) & FormatHelpers.FormatNumber(Pass.OddsMargin, Pass.ValueFormat) & StringTable2.GetText(36886), 0, he)
                If Pass.Summary.Proportion2 > 0 And Pass.Summary.Proportion1 >= 0 Then
                    Temp = Pass.Summary.OddsRatio
                Else
                    Temp = -1.7E+308
                End If
                ReportPrinter.WriteCell(StringTable2.GetText(1091256) & FormatHelpers.FormatNumber(Temp, Pass.ValueFormat), 0, he)
                ReportPrinter.Commit(he)
                ReportPrinter.SetTabStops(Header, 7, 0.5, 2.5, 4.4, 5.4, 5.7, 6.7, 7.2, 0, 0, 1, 1, 0, 0, 0)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(256984), 0, StringTable2.GetText(256984), 0, "", 0, StringTable2.GetText(1089777), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(1008242) & Pass.HeaderSuffix, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(424940), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(1089823), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                NoteText = ""
                RejectText = StringTable2.GetText(275725)
                AcceptText = StringTable2.GetText(275732)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.OddsTestFlag1, StringTable2.GetText(1091908), StringTable2.GetText(1090014), Pass.Hypotheses(93), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.OddsTestFlag2, StringTable2.GetText(1091965), StringTable2.GetText(1090014), Pass.Hypotheses(94), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1088844), StringTable2.GetText(337202), Pass.Hypotheses(83), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1088901), StringTable2.GetText(337202), Pass.Hypotheses(84), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
            Case 23
                ' Model 23 mirrors model 21 and reads Hypotheses 91, 92, 81 and 82.
                ReportPrinter.WriteTitle(StringTable2.GetText(1093723) & FormatHelpers.FormatNumber(Pass.OddsMargin, Pass.ValueFormat) & StringTable2.GetText(1093828) & FormatHelpers.FormatNumber(Pass.OddsMargin, Pass.ValueFormat) & StringTable2.GetText(36886), 0, he)
                If Pass.Summary.Proportion2 > 0 And Pass.Summary.Proportion1 >= 0 Then
                    Temp = Pass.Summary.OddsRatio
                Else
                    Temp = -1.7E+308
                End If
                ReportPrinter.WriteCell(StringTable2.GetText(1091256) & FormatHelpers.FormatNumber(Temp, Pass.ValueFormat), 0, he)
                ReportPrinter.Commit(he)
                ReportPrinter.SetTabStops(Header, 7, 0.5, 2.5, 4.4, 5.4, 5.7, 6.7, 7.2, 0, 0, 1, 1, 0, 0, 0)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(256984), 0, StringTable2.GetText(256984), 0, "", 0, StringTable2.GetText(1089777), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(1008242) & Pass.HeaderSuffix, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(424940), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(1089823), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                NoteText = ""
                RejectText = StringTable2.GetText(275725)
                AcceptText = StringTable2.GetText(275732)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.OddsTestFlag1, StringTable2.GetText(1091908), StringTable2.GetText(1090014), Pass.Hypotheses(91), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.OddsTestFlag2, StringTable2.GetText(1091965), StringTable2.GetText(1090014), Pass.Hypotheses(92), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1088844), StringTable2.GetText(337202), Pass.Hypotheses(81), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1088901), StringTable2.GetText(337202), Pass.Hypotheses(82), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
            Case 24
                ' Model 24 combines the odds-ratio summary with the two-bound layout of models 19
                ' and 20. Its title takes RatioMarginLower and RatioMarginUpper, formatted with
                ' RatioFormat.
                ReportPrinter.WriteTitle(StringTable2.GetText(1093887) & FormatHelpers.FormatNumber(Pass.RatioMarginLower, Pass.RatioFormat) & StringTable2.GetText(1093984) & FormatHelpers.FormatNumber(Pass.RatioMarginUpper, Pass.RatioFormat) & StringTable2.GetText(1092980), 0, he)
                If Pass.Summary.Proportion2 > 0 And Pass.Summary.Proportion1 >= 0 Then
                    Temp = Pass.Summary.OddsRatio
                Else
                    Temp = -1.7E+308
                End If
                ' The label for the stored odds ratio here comes from a table entry that differs
                ' from the one used in models 10 to 12 and 21 to 23.
                ReportPrinter.WriteCell(StringTable2.GetText(1094013) & FormatHelpers.FormatNumber(Temp, Pass.ValueFormat), 0, he)
                ReportPrinter.Commit(he)
                ReportPrinter.SetTabStops(Header, 7, 0.5, 2.4, 3.3, 4.2, 5.1, 6.0R, 6.1, 0, 1, 1, 1, 1, 1, 0)
                ReportPrinter.ApplyTabsToSelection(Header, he)
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(1093029), 0, StringTable2.GetText(1093029), 0, StringTable2.GetText(1093050), 0, StringTable2.GetText(1093050), 0, "", 0, StringTable2.GetText(1089777), 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(1089800), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(1008242) & Pass.HeaderSuffix, 0, he)
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(1089823), 0, he)
                ReportPrinter.SetPosition(he, 0, 0)
                NoteText = ""
                RejectText = StringTable2.GetText(275725)
                AcceptText = StringTable2.GetText(275732)
                ' Two null rows gated by OddsTestFlag1 and 2 and two ShowTests rows, reading
                ' Hypotheses 89, 90, 87 and 88.
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.OddsTestFlag1, StringTable2.GetText(1093071), StringTable2.GetText(1090014), Pass.Hypotheses(89), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowNullTests * Pass.OddsTestFlag2, StringTable2.GetText(1093098), StringTable2.GetText(1090014), Pass.Hypotheses(90), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1093152), StringTable2.GetText(337202), Pass.Hypotheses(87), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
                HypothesisTests.WriteHypothesisRow(Pass.ShowTests, StringTable2.GetText(1093179), StringTable2.GetText(337202), Pass.Hypotheses(88), Pass.Alpha, Pass.ValueFormat, Pass.ProbFormat, RejectText, AcceptText, he)
        End Select
        ' Runs after every branch, and also when Model matched no case. Commit is called twice in
        ' a row, so the section always ends with two commits of he.
        ReportPrinter.Commit(he)
        ReportPrinter.Commit(he)
    End Sub
End Module
End Namespace
