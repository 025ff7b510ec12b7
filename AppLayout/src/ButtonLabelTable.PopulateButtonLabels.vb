' Fills a caller-supplied string array with the titles, row labels and combo-box buttons of a
' panel laid out through a shared PanelState, storing each value returned by the layout calls at a
' fixed array slot. The work runs in a fixed order: column titles first, then a 20-row label
' column at text offset 130, then three 20-button columns started at 85, 235 and 385. The mode
' argument picks numeric codes that are appended to each button column's name. PushState and
' PopState calls separate these groups, so each AddLabelTitle, AddLabel and AddButton call acts on
' whatever state the preceding calls left behind.
Partial Module ButtonLabelTable

    ''' <summary>
    ''' The highest slot written is 520, so labels needs at least 521 entries, or the first
    ''' out-of-range write throws IndexOutOfRangeException. Only slot 334 and slots 436 through 520
    ''' are written, and every other slot keeps its value. ByRef on state means every layout change
    ''' made here reaches the caller, even if PanelState is a value type.
    ''' </summary>
    Public Sub PopulateButtonLabels(ByVal mode As Int32, ByRef labels As String(), ByRef state As LabelLayout.PanelState)

        ' Pushes the state that the title and label groups below build on before the series of
        ' PopState calls that separate each later group.
        state.PushState()

        ' This title and the one stored in slot 436 are added without a column value, unlike the
        ' titles that follow, which each pass one.
        labels(334) = state.AddLabelTitle("")
        labels(436) = state.AddLabelTitle(ResourceStrings.Lookup(578052))
        state.PopState()

        ' The column values 118, 268 and 418 used for titles are each 33 more than the SetStart
        ' value of a button column further down (85, 235 and 385), and like those starts they are
        ' 150 apart.
        labels(439) = state.AddLabelTitle("", 118)
        labels(439) = state.AddLabelTitle(ResourceStrings.Lookup(582659), 118)

        state.PopState()

        ' Two titles, in slots 437 and 438, share column value 268, the one that corresponds to
        ' the middle button column started at 235.
        labels(437) = state.AddLabelTitle(ResourceStrings.Lookup(578109), 268)
        labels(438) = state.AddLabelTitle(ResourceStrings.Lookup(578132), 268)

        state.PopState()

        ' Column value 418 corresponds to the right button column started at 385.
        labels(440) = state.AddLabelTitle("", 418)
        labels(440) = state.AddLabelTitle(ResourceStrings.Lookup(582704), 418)

        state.PushState()

        ' The text offset is set before the AddLabel calls, so it applies to the 20 row labels
        ' stored in slots 441 through 460, one per row, matching the 20 buttons in each button
        ' column below.
        state.SetTextOffset(130)
        labels(441) = state.AddLabel(ResourceStrings.Lookup(20279))
        labels(442) = state.AddLabel(ResourceStrings.Lookup(9032))
        labels(443) = state.AddLabel(ResourceStrings.Lookup(9035))
        labels(444) = state.AddLabel(ResourceStrings.Lookup(9038))
        labels(445) = state.AddLabel(ResourceStrings.Lookup(1979))
        labels(446) = state.AddLabel(ResourceStrings.Lookup(9041))
        labels(447) = state.AddLabel(ResourceStrings.Lookup(8865))
        labels(448) = state.AddLabel(ResourceStrings.Lookup(7865))
        labels(449) = state.AddLabel(ResourceStrings.Lookup(9044))
        labels(450) = state.AddLabel(ResourceStrings.Lookup(1982))
        labels(451) = state.AddLabel(ResourceStrings.Lookup(10628))
        labels(452) = state.AddLabel(ResourceStrings.Lookup(11419))
        labels(453) = state.AddLabel(ResourceStrings.Lookup(11735))
        labels(454) = state.AddLabel(ResourceStrings.Lookup(11803))
        labels(455) = state.AddLabel(ResourceStrings.Lookup(9047))
        labels(456) = state.AddLabel(ResourceStrings.Lookup(11771))
        labels(457) = state.AddLabel(ResourceStrings.Lookup(11895))
        labels(458) = state.AddLabel(ResourceStrings.Lookup(11841))
        labels(459) = state.AddLabel(ResourceStrings.Lookup(11890))
        labels(460) = state.AddLabel(ResourceStrings.Lookup(1987))

        ' Nothing for an Int32 is 0, so any mode other than 1 or 2 leaves both codes at 0, and
        ' every button name then ends in the text "0".
        Dim firstCode As Int32 = Nothing
        Dim secondCode As Int32 = Nothing
        Select Case mode
            ' With mode 1, the middle column (start 235) gets suffix 1395, while the left and
            ' right columns get 1396.
            Case 1
                firstCode = 1395
                secondCode = 1396
            ' With mode 2, both codes are 308, so all three columns carry the same suffix and
            ' differ only by the looked-up prefix.
            Case 2
                firstCode = 308
                secondCode = 308
        End Select

        state.PopState()

        ' The left button column starts at 85 and fills slots 481 through 500. Every button in it
        ' gets the same name, Lookup(582741) followed by secondCode as decimal text, because &
        ' converts the Int32 to a string. For mode 1 that is the looked-up text followed by
        ' "1396". Only the third argument changes from row to row.
        state.SetStart(85)
        labels(481) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(582741) & secondCode, ResourceStrings.Lookup(582752))
        labels(482) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(582741) & secondCode, ResourceStrings.Lookup(582823))
        labels(483) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(582741) & secondCode, ResourceStrings.Lookup(582894))
        labels(484) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(582741) & secondCode, ResourceStrings.Lookup(582965))
        labels(485) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(582741) & secondCode, ResourceStrings.Lookup(583036))
        labels(486) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(582741) & secondCode, ResourceStrings.Lookup(583107))
        labels(487) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(582741) & secondCode, ResourceStrings.Lookup(583178))
        labels(488) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(582741) & secondCode, ResourceStrings.Lookup(583249))
        labels(489) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(582741) & secondCode, ResourceStrings.Lookup(583320))
        labels(490) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(582741) & secondCode, ResourceStrings.Lookup(583391))
        labels(491) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(582741) & secondCode, ResourceStrings.Lookup(583464))
        labels(492) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(582741) & secondCode, ResourceStrings.Lookup(583537))
        labels(493) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(582741) & secondCode, ResourceStrings.Lookup(583610))
        labels(494) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(582741) & secondCode, ResourceStrings.Lookup(583683))
        labels(495) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(582741) & secondCode, ResourceStrings.Lookup(583756))
        labels(496) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(582741) & secondCode, ResourceStrings.Lookup(583829))
        labels(497) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(582741) & secondCode, ResourceStrings.Lookup(583902))
        labels(498) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(582741) & secondCode, ResourceStrings.Lookup(583975))
        labels(499) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(582741) & secondCode, ResourceStrings.Lookup(584048))
        labels(500) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(582741) & secondCode, ResourceStrings.Lookup(584121))

        ' This PopState call closes the left button column before the next column is started at
        ' its own SetStart value.
        state.PopState()

        ' The middle column starts at 235 and uses firstCode with its own prefix. Its buttons go
        ' into slots 461 through 480, so slot order does not follow left-to-right screen order,
        ' since the left column holds the higher slots 481 through 500.
        state.SetStart(235)
        labels(461) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(579673) & firstCode, ResourceStrings.Lookup(579684))
        labels(462) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(579673) & firstCode, ResourceStrings.Lookup(579759))
        labels(463) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(579673) & firstCode, ResourceStrings.Lookup(579834))
        labels(464) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(579673) & firstCode, ResourceStrings.Lookup(579909))
        labels(465) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(579673) & firstCode, ResourceStrings.Lookup(579984))
        labels(466) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(579673) & firstCode, ResourceStrings.Lookup(580059))
        labels(467) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(579673) & firstCode, ResourceStrings.Lookup(580134))
        labels(468) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(579673) & firstCode, ResourceStrings.Lookup(580209))
        labels(469) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(579673) & firstCode, ResourceStrings.Lookup(580284))
        labels(470) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(579673) & firstCode, ResourceStrings.Lookup(580359))
        labels(471) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(579673) & firstCode, ResourceStrings.Lookup(580436))
        labels(472) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(579673) & firstCode, ResourceStrings.Lookup(580513))
        labels(473) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(579673) & firstCode, ResourceStrings.Lookup(580590))
        labels(474) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(579673) & firstCode, ResourceStrings.Lookup(580667))
        labels(475) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(579673) & firstCode, ResourceStrings.Lookup(580744))
        labels(476) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(579673) & firstCode, ResourceStrings.Lookup(580821))
        labels(477) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(579673) & firstCode, ResourceStrings.Lookup(580898))
        labels(478) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(579673) & firstCode, ResourceStrings.Lookup(580975))
        labels(479) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(579673) & firstCode, ResourceStrings.Lookup(581052))
        labels(480) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(579673) & firstCode, ResourceStrings.Lookup(581129))

        ' This PopState call separates the middle column from the right column, the same way the
        ' call before the middle column separated it from the left one.
        state.PopState()

        ' The right column starts at 385, fills slots 501 through 520 and uses secondCode like the
        ' left column. Its prefix comes from Lookup(584194) rather than Lookup(582741), so for
        ' mode 1 the outer columns share the suffix 1396 but keep different names.
        state.SetStart(385)
        labels(501) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(584194) & secondCode, ResourceStrings.Lookup(584205))
        labels(502) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(584194) & secondCode, ResourceStrings.Lookup(584268))
        labels(503) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(584194) & secondCode, ResourceStrings.Lookup(584331))
        labels(504) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(584194) & secondCode, ResourceStrings.Lookup(584394))
        labels(505) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(584194) & secondCode, ResourceStrings.Lookup(584457))
        labels(506) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(584194) & secondCode, ResourceStrings.Lookup(584520))
        labels(507) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(584194) & secondCode, ResourceStrings.Lookup(584583))
        labels(508) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(584194) & secondCode, ResourceStrings.Lookup(584646))
        labels(509) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(584194) & secondCode, ResourceStrings.Lookup(584709))
        labels(510) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(584194) & secondCode, ResourceStrings.Lookup(584772))
        labels(511) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(584194) & secondCode, ResourceStrings.Lookup(584837))
        labels(512) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(584194) & secondCode, ResourceStrings.Lookup(584902))
        labels(513) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(584194) & secondCode, ResourceStrings.Lookup(584967))
        labels(514) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(584194) & secondCode, ResourceStrings.Lookup(585032))
        labels(515) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(584194) & secondCode, ResourceStrings.Lookup(585097))
        labels(516) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(584194) & secondCode, ResourceStrings.Lookup(585162))
        labels(517) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(584194) & secondCode, ResourceStrings.Lookup(585227))
        labels(518) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(584194) & secondCode, ResourceStrings.Lookup(585292))
        labels(519) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(584194) & secondCode, ResourceStrings.Lookup(585357))
        labels(520) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(584194) & secondCode, ResourceStrings.Lookup(585422))

    End Sub

End Module
