' Fills one shared captions array with the values returned by a panel as it lays out a grid of
' titles, row labels and combo-box buttons. Header titles come first, then a run of twenty row
' labels, then three groups of twenty buttons each. The procedure type picks two group numbers
' that are appended to each button's first text argument. The panel's PushState, PopState and
' SetStart calls between the groups set where each group is placed, so the order of calls matters.
Imports PASS_15.Enums

Partial Module ButtonLabelTable
''' <summary>
''' Every slot it writes lies between 327 and 430, so captions must have an upper bound of at least
''' 430 or an IndexOutOfRangeException is thrown. Slots outside those written here keep their prior
''' values. Passing panel ByRef means any layout changes persist in the caller's variable even if
''' PanelState is a value type.
''' </summary>
Public Sub PopulateButtons(ByVal procedureType As Integer, ByRef captions() As String, ByRef panel As LabelLayout.PanelState)

    ' The state pushed here comes before the first title pair, which is added without a column
    ' argument; the later title pairs pass one explicitly.
    panel.PushState()

    ' Slot 350 gets whatever the panel returns for a title with empty text, ahead of the title in
    ' slot 344.
    captions(350) = panel.AddLabelTitle("")

    captions(344) = panel.AddLabelTitle(StringTable.Lookup(578052))

    panel.PopState()

    ' From here on, title pairs pass explicit column values of 118, 268 and 418, which are 150
    ' apart. Each PopState comes before the next pair. Lookup 578063 is used both here and for
    ' slot 341, so two columns share that heading text.
    captions(337) = panel.AddLabelTitle(StringTable.Lookup(578063), 118)
    captions(348) = panel.AddLabelTitle(StringTable.Lookup(578084), 118)

    panel.PopState()

    ' Second title column at 268, which is 150 to the right of 118.
    captions(327) = panel.AddLabelTitle(StringTable.Lookup(578109), 268)
    captions(347) = panel.AddLabelTitle(StringTable.Lookup(578132), 268)

    panel.PopState()

    ' Third title column at 418, holding slots 341 and 338.
    captions(341) = panel.AddLabelTitle(StringTable.Lookup(578063), 418)
    captions(338) = panel.AddLabelTitle(StringTable.Lookup(578157), 418)

    ' A fresh state is pushed before the row labels so the button groups below can PopState back
    ' to it.
    panel.PushState()

    ' Twenty row labels fill the consecutive slots 351 through 370. Each button group below also
    ' has twenty entries, so the groups match this label run one for one.
    captions(351) = panel.AddLabel(StringTable.Lookup(20279))

    captions(352) = panel.AddLabel(StringTable.Lookup(9032))

    captions(353) = panel.AddLabel(StringTable.Lookup(9035))

    captions(354) = panel.AddLabel(StringTable.Lookup(9038))

    captions(355) = panel.AddLabel(StringTable.Lookup(1979))

    captions(356) = panel.AddLabel(StringTable.Lookup(9041))

    captions(357) = panel.AddLabel(StringTable.Lookup(8865))

    captions(358) = panel.AddLabel(StringTable.Lookup(7865))

    captions(359) = panel.AddLabel(StringTable.Lookup(9044))

    captions(360) = panel.AddLabel(StringTable.Lookup(1982))

    captions(361) = panel.AddLabel(StringTable.Lookup(10628))

    captions(362) = panel.AddLabel(StringTable.Lookup(11419))

    captions(363) = panel.AddLabel(StringTable.Lookup(11735))

    captions(364) = panel.AddLabel(StringTable.Lookup(11803))

    captions(365) = panel.AddLabel(StringTable.Lookup(9047))

    captions(366) = panel.AddLabel(StringTable.Lookup(11771))

    captions(367) = panel.AddLabel(StringTable.Lookup(11895))

    captions(368) = panel.AddLabel(StringTable.Lookup(11841))

    captions(369) = panel.AddLabel(StringTable.Lookup(11890))

    captions(370) = panel.AddLabel(StringTable.Lookup(1987))

    ' Both group numbers start as 0 because VB initialises Integer locals to zero.
    Dim plotGroup As Integer, panelGroup As Integer

    ' For any procedureType other than 1 or 2, neither case runs. Both numbers stay 0, so the
    ' button texts get "0" appended.
    Select Case procedureType
        Case 1
            plotGroup = 1395
            panelGroup = 1396
        ' Type 2 uses the same number for both the plot and panel groups. Type 1 uses two
        ' different numbers, 1395 and 1396.
        Case 2
            plotGroup = 308
            panelGroup = 308
    End Select

    ' PopState is called before each button group, and each group then sets its own start with
    ' SetStart.
    panel.PopState()

    ' Start 75 for this group, with the next groups at 225 and 375. That is the same 150 spacing
    ' as the title columns, each offset 43 to the left of its title at 118, 268 and 418.
    panel.SetStart(75)
    ' The second argument is a looked-up prefix with the group number appended. For procedureType
    ' 2 this is Lookup(578180) followed by "308". The third argument is a separate lookup per
    ' button.
    captions(391) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(578180) & panelGroup, StringTable.Lookup(578191))
    captions(392) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(578180) & panelGroup, StringTable.Lookup(578264))
    captions(393) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(578180) & panelGroup, StringTable.Lookup(578337))
    captions(394) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(578180) & panelGroup, StringTable.Lookup(578410))
    captions(395) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(578180) & panelGroup, StringTable.Lookup(578483))
    captions(396) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(578180) & panelGroup, StringTable.Lookup(578556))
    captions(397) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(578180) & panelGroup, StringTable.Lookup(578629))
    captions(398) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(578180) & panelGroup, StringTable.Lookup(578702))
    captions(399) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(578180) & panelGroup, StringTable.Lookup(578775))
    captions(400) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(578180) & panelGroup, StringTable.Lookup(578848))
    captions(401) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(578180) & panelGroup, StringTable.Lookup(578923))
    captions(402) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(578180) & panelGroup, StringTable.Lookup(578998))
    captions(403) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(578180) & panelGroup, StringTable.Lookup(579073))
    captions(404) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(578180) & panelGroup, StringTable.Lookup(579148))
    captions(405) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(578180) & panelGroup, StringTable.Lookup(579223))
    captions(406) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(578180) & panelGroup, StringTable.Lookup(579298))
    captions(407) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(578180) & panelGroup, StringTable.Lookup(579373))
    captions(408) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(578180) & panelGroup, StringTable.Lookup(579448))
    captions(409) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(578180) & panelGroup, StringTable.Lookup(579523))
    captions(410) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(578180) & panelGroup, StringTable.Lookup(579598))

    panel.PopState()

    ' Added second in the code but placed in the middle column at 225. It fills slots 371–390,
    ' which come before the first group's slots 391–410 in the array.
    panel.SetStart(225)
    ' This middle group alone uses plotGroup rather than panelGroup. So for procedureType 1 it
    ' gets 1395 while the other two groups get 1396.
    captions(371) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(579673) & plotGroup, StringTable.Lookup(579684))
    captions(372) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(579673) & plotGroup, StringTable.Lookup(579759))
    captions(373) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(579673) & plotGroup, StringTable.Lookup(579834))
    captions(374) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(579673) & plotGroup, StringTable.Lookup(579909))
    captions(375) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(579673) & plotGroup, StringTable.Lookup(579984))
    captions(376) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(579673) & plotGroup, StringTable.Lookup(580059))
    captions(377) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(579673) & plotGroup, StringTable.Lookup(580134))
    captions(378) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(579673) & plotGroup, StringTable.Lookup(580209))
    captions(379) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(579673) & plotGroup, StringTable.Lookup(580284))
    captions(380) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(579673) & plotGroup, StringTable.Lookup(580359))
    captions(381) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(579673) & plotGroup, StringTable.Lookup(580436))
    captions(382) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(579673) & plotGroup, StringTable.Lookup(580513))
    captions(383) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(579673) & plotGroup, StringTable.Lookup(580590))
    captions(384) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(579673) & plotGroup, StringTable.Lookup(580667))
    captions(385) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(579673) & plotGroup, StringTable.Lookup(580744))
    captions(386) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(579673) & plotGroup, StringTable.Lookup(580821))
    captions(387) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(579673) & plotGroup, StringTable.Lookup(580898))
    captions(388) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(579673) & plotGroup, StringTable.Lookup(580975))
    captions(389) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(579673) & plotGroup, StringTable.Lookup(581052))
    captions(390) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(579673) & plotGroup, StringTable.Lookup(581129))

    panel.PopState()

    ' The last group is placed at 375 and fills slots 411 through 430, the highest index this
    ' method writes.
    panel.SetStart(375)
    ' This group uses the same panelGroup number as the first group but a different lookup prefix,
    ' 581206 rather than 578180.
    captions(411) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(581206) & panelGroup, StringTable.Lookup(581217))
    captions(412) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(581206) & panelGroup, StringTable.Lookup(581288))
    captions(413) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(581206) & panelGroup, StringTable.Lookup(581359))
    captions(414) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(581206) & panelGroup, StringTable.Lookup(581430))
    captions(415) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(581206) & panelGroup, StringTable.Lookup(581501))
    captions(416) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(581206) & panelGroup, StringTable.Lookup(581572))
    captions(417) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(581206) & panelGroup, StringTable.Lookup(581643))
    captions(418) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(581206) & panelGroup, StringTable.Lookup(581714))
    captions(419) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(581206) & panelGroup, StringTable.Lookup(581785))
    captions(420) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(581206) & panelGroup, StringTable.Lookup(581856))
    captions(421) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(581206) & panelGroup, StringTable.Lookup(581929))
    captions(422) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(581206) & panelGroup, StringTable.Lookup(582002))
    captions(423) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(581206) & panelGroup, StringTable.Lookup(582075))
    captions(424) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(581206) & panelGroup, StringTable.Lookup(582148))
    captions(425) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(581206) & panelGroup, StringTable.Lookup(582221))
    captions(426) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(581206) & panelGroup, StringTable.Lookup(582294))
    captions(427) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(581206) & panelGroup, StringTable.Lookup(582367))
    captions(428) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(581206) & panelGroup, StringTable.Lookup(582440))
    captions(429) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(581206) & panelGroup, StringTable.Lookup(582513))
    captions(430) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(581206) & panelGroup, StringTable.Lookup(582586))

End Sub

End Module
