' Fills the caller's catalog with 23 top-level groups, in three levels: groups, sections and
' entries. Each group gets a looked-up Name and a distinct _OutLineTop anchor. It then gets either
' a Caption of its own or a set of sections, and each section holds either a Label or a list of
' entries with Titles. Every name comes from StringTable.Lookup, and every Label, Title or Caption
' comes from JoinIntegers applied to a fixed integer array. After all groups are written, a
' closing pass joins each entry-backed section's Titles into its Label, and each sectioned group's
' section Labels into its Caption, with the lookup 34324 string between neighbours. That pass
' reads what the group blocks stored, so it has to come last.
Partial Module CatalogBuilder
    ''' <summary>
    ''' Works in two passes over Data in place. First a long fixed run of With blocks sets names,
    ''' anchors and raw strings. Then the nested loops at the end derive the missing Labels and
    ''' Captions from those raw strings. Nothing is read from Data before it is written, so the only
    ''' order that matters is blocks first, roll-up second.
    ''' </summary>
    Public Sub PopulateCatalog(ByRef Data As ReportModule.ItemCollection, ByVal UseCoded As Boolean)

        ' TopIndex starts at 0 and is raised before each group block, so the first group written
        ' is Groups(1); every collection in this method is addressed from 1 up to its Resize
        ' count. SubIndex1 restarts at 0 in every group block, and SubIndex2 restarts at 0 in
        ' every entry-backed section.
        Dim TopIndex As Integer = 0 : Dim SubIndex1, SubIndex2 As Integer
        ' Used only by the roll-up loops at the end. The group blocks never touch these counters.
        Dim iTopCount, iSubCount1, iSubCount2 As Integer

        ' 23 is exactly the number of group blocks below, from 'Cluster Randomized' to 'Tools';
        ' TopIndex reaches 23 at the last one. Adding or removing a group block means changing
        ' this count as well. Otherwise TopIndex walks past the slots prepared here, or a slot is
        ' left with no Name or Anchor.
        Dim CurIndex As Integer = 23 : Data.Resize(CurIndex)

        'Cluster Randomized
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        ' Every group block has the same shape: Name from the string table, Anchor set to one
        ' _OutLineTop member, then either Resize followed by sections, or a Caption set directly
        ' when the group has no sections. Resize comes before any Sections(i) access because those
        ' indices are only prepared by it.
        With Data.Groups(TopIndex)
            ' A group's Name id is reused as a child Name under other groups. 548953 also names
            ' entries in the second, third and Survival entry lists and a section under Rates, so
            ' those children look up the same text as this group.
            .Name = StringTable.Lookup(548953)
            ' All 23 blocks use a different _OutLineTop member, so no two groups share an Anchor;
            ' a new group needs its own member.
            .Anchor = PASS_15.Enums._OutLineTop.ClusterRandomized
            ' The count passed to each Resize in this method equals the number of SubIndex
            ' increments in its block (five sections here). A section or entry that is added or
            ' removed needs the matching Resize changed too.
            .Resize(5)
            SubIndex1 = SubIndex1 + 1
            ' The first two sections here are entry-backed: they get Resize and entries but no
            ' Label, and their Label is assembled by the roll-up from the entry Titles.
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(548990)
                ' Four entries follow. Their Names 549009, 549044, 549075 and 549122 are the same
                ' ids used as entry Names in many other entry-backed sections; three of them are
                ' the Non-Inferiority, Superiority and Equivalence group Names.
                .Resize(4)
                ' SubIndex2 is shared by every entry-backed section in the method, so it is zeroed
                ' here and raised before each entry. Without the reset it would continue from the
                ' previous section's last index.
                SubIndex2 = 0
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549009)
                    ' Worked example for the roll-up: this section's Label becomes T1 + S + T2 + S
                    ' + T3 + S + T4. Here T1 is this Title, T2 to T4 are the three Titles below,
                    ' and S is the lookup 34324 string. No S follows T4, because the separator
                    ' step skips the last entry.
                    .Title = JoinIntegers(New Integer() {341, 416, 438})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549044)
                    .Title = JoinIntegers(New Integer() {342})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549075)
                    .Title = JoinIntegers(New Integer() {343})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549122)
                    .Title = JoinIntegers(New Integer() {344})
                End With
            End With
            SubIndex1 = SubIndex1 + 1
            ' These four entries repeat, id for id, the four entries of the 550954 section under
            ' Proportions ({366,415,437}, {231,232}, {146,147}, {233,234}). They are separate
            ' copies, so editing one leaves the other as it was.
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549145)
                .Resize(4)
                SubIndex2 = 0
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549009)
                    .Title = JoinIntegers(New Integer() {366, 415, 437})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549044)
                    .Title = JoinIntegers(New Integer() {231, 232})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549075)
                    .Title = JoinIntegers(New Integer() {146, 147})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549122)
                    .Title = JoinIntegers(New Integer() {233, 234})
                End With
            End With
            SubIndex1 = SubIndex1 + 1
            ' The remaining three sections are label-backed: Label is set directly and no entries
            ' are created for them. No section in this method gets both a preset Label and
            ' entries.
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549176)
                .Label = JoinIntegers(New Integer() {347, 417, 436})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549209)
                ' {345} is also the Title of the 548953-named entry in the Survival entry list.
                ' For each group, the section Named 549209 matches the Survival entry that carries
                ' that group's Name id.
                .Label = JoinIntegers(New Integer() {345})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549226)
                ' 416, 415 and 417 each already appear in an earlier array of this group (the
                ' first Titles of the first two sections and the third section's Label). The
                ' roll-up does not remove repeats, so both strings end up in the Caption.
                .Label = JoinIntegers(New Integer() {416, 415, 417})
            End With
        End With

        'Conditional Power
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        ' Conditional Power has three label-backed sections. Their Names reuse other groups' Name
        ' ids: 88284 (Means), 549288 (Proportions) and 549209 (Survival).
        With Data.Groups(TopIndex)
            .Name = StringTable.Lookup(549253)
            .Anchor = PASS_15.Enums._OutLineTop.ConditionalPower
            .Resize(3)
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(88284)
                ' 106, 104, 105 and 103 are exactly the single-value Titles of the 549253-named
                ' entries in the first, second, third and fifth Means sections. 549253 is this
                ' group's own Name id. The same mirroring holds for {102,101} against the
                ' Proportions entries and {100} against the Survival entry. Both sides are typed
                ' by hand, so a change on one side must be copied to the other.
                .Label = JoinIntegers(New Integer() {106, 104, 105, 103})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549288)
                .Label = JoinIntegers(New Integer() {102, 101})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549209)
                .Label = JoinIntegers(New Integer() {100})
            End With
        End With

        'Confidence Intervals
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        ' Confidence Intervals has twelve label-backed sections and no entries. Its Caption is
        ' therefore only the twelve Labels in SubIndex1 order, with the separator between them.
        With Data.Groups(TopIndex)
            .Name = StringTable.Lookup(549311)
            .Anchor = PASS_15.Enums._OutLineTop.ConfidenceIntervals
            .Resize(12)
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(232574)
                ' 26 and 316 to 318 form the 549561 entry Title in the first Correlation section.
                ' 319 to 321 appear in that group's other section Labels.
                .Label = JoinIntegers(New Integer() {26, 316, 317, 318, 319, 320, 321})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(88284)
                .Label = JoinIntegers(New Integer() {7, 6, 9, 8, 11, 10, 355})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(257493)
                .Label = JoinIntegers(New Integer() {439, 328})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549288)
                ' 16 and 131 are also the 549561 entry Title in the first Proportions section, and
                ' 22 to 24 are the 549561 entry Title in the third. 321 is shared with
                ' Correlation's 549706 section.
                .Label = JoinIntegers(New Integer() {16, 131, 22, 23, 24, 321})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549352)
                .Label = JoinIntegers(New Integer() {325, 326})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549383)
                .Label = JoinIntegers(New Integer() {340})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549422)
                ' 549422 is the Regression group's Name id. 340 is repeated here and in the next
                ' section's neighbour 549383, which in turn matches Regression's 549383 section
                ' ({340}).
                .Label = JoinIntegers(New Integer() {25, 391, 392, 393, 323, 340})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549443)
                .Label = JoinIntegers(New Integer() {322})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549450)
                .Label = JoinIntegers(New Integer() {420, 421, 422})
            End With
            SubIndex1 = SubIndex1 + 1
            ' {12, 13, 18} is also the Label of the first Variances section (551795), and
            ' {19,20,21,14,15} two sections below splits into that group's second and third
            ' section Labels.
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549505)
                .Label = JoinIntegers(New Integer() {12, 13, 18})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549209)
                ' The id 549209 and the array {327,328,329,330} pair with the Survival section
                ' named 549311, which is this group's own Name id. The two groups point at each
                ' other with identical arrays.
                .Label = JoinIntegers(New Integer() {327, 328, 329, 330})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549542)
                .Label = JoinIntegers(New Integer() {19, 20, 21, 14, 15})
            End With
        End With

        'Correlation
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        ' Correlation's Name id 232574 is also used as a section Name under Confidence Intervals,
        ' Nonparametric and Simulation, and for this group's own first section.
        With Data.Groups(TopIndex)
            .Name = StringTable.Lookup(232574)
            .Anchor = PASS_15.Enums._OutLineTop.Correlation
            .Resize(5)
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(232574)
                ' This is the only entry-backed section of the group. Its two Titles (seven
                ' values, then four) are joined into one Label by the roll-up; the other four
                ' sections are label-backed.
                .Resize(2)
                SubIndex2 = 0
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549009)
                    .Title = JoinIntegers(New Integer() {120, 311, 312, 313, 314, 121, 315})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549561)
                    .Title = JoinIntegers(New Integer() {26, 316, 317, 318})
                End With
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549600)
                .Label = JoinIntegers(New Integer() {254, 255, 320})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549661)
                .Label = JoinIntegers(New Integer() {128, 319})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549706)
                .Label = JoinIntegers(New Integer() {41, 321})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549749)
                .Label = JoinIntegers(New Integer() {68})
            End With
        End With

        'DOE
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        ' DOE has two label-backed sections and no entries, so its Caption is L1 + S + L2.
        With Data.Groups(TopIndex)
            .Name = StringTable.Lookup(549808)
            .Anchor = PASS_15.Enums._OutLineTop.DOE
            .Resize(2)
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(349501)
                .Label = JoinIntegers(New Integer() {42})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549851)
                ' The arrays are never sorted in this method. They go to JoinIntegers exactly in
                ' the written order, so reordering values here changes the resulting string.
                .Label = JoinIntegers(New Integer() {29, 34, 35, 28, 30, 31, 32, 33, 27})
            End With
        End With

        'Equivalence
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        ' The Equivalence, Non-Inferiority and Superiority groups follow one pattern. Their
        ' sections are named with the Means, Proportions, Rates and Survival group ids and gather
        ' values from entries elsewhere that carry the group's own Name id.
        With Data.Groups(TopIndex)
            .Name = StringTable.Lookup(549122)
            .Anchor = PASS_15.Enums._OutLineTop.Equivalence
            .Resize(4)
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(88284)
                ' These eleven values are the union of the Titles of the 549122-named entries in
                ' the first, second, third, fifth and sixth Means sections, without 434 and 435.
                ' Those two sit in this group's 549176 section instead, and 549176 is the Rates
                ' group's Name id. Non-Inferiority splits off 430/432 the same way, and
                ' Superiority 431/433.
                .Label = JoinIntegers(New Integer() {369, 364, 201, 245, 203, 249, 246, 247, 256, 257, 344})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549288)
                ' Exactly the union of the 549122-named entry Titles in the first four Proportions
                ' sections: {353}, {237,238}, {226,227,228} and {233,234}.
                .Label = JoinIntegers(New Integer() {353, 237, 238, 226, 227, 228, 233, 234})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549176)
                .Label = JoinIntegers(New Integer() {434, 435})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549209)
                ' {95, 96} matches the 549122-named entry in the Survival entry list.
                .Label = JoinIntegers(New Integer() {95, 96})
            End With
        End With

        'Group Sequential
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        ' Group Sequential mirrors other groups completely: each of its three Labels equals what
        ' the 549890-named entries (its own Name id) hold under Means, Proportions and Survival.
        With Data.Groups(TopIndex)
            .Name = StringTable.Lookup(549890)
            .Anchor = PASS_15.Enums._OutLineTop.GroupSequential
            .Resize(3)
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(88284)
                ' Equal to the 549890-named entry Title in the third Means section.
                .Label = JoinIntegers(New Integer() {139, 43, 45, 44})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549288)
                ' Equal to the 549890-named Titles of the first Proportions section
                ' ({383,160,134,162}) plus the third ({140,46,51,52,53,55,56,57}).
                .Label = JoinIntegers(New Integer() {383, 140, 46, 51, 52, 53, 55, 56, 57, 160, 134, 162})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549209)
                .Label = JoinIntegers(New Integer() {141, 397})
            End With
        End With

        'Means
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        ' Means is the largest group: 15 sections, of which the first three and the fifth, sixth,
        ' seventh and fourteenth are entry-backed and the other eight label-backed. Its Caption is
        ' built entirely by the roll-up.
        With Data.Groups(TopIndex)
            .Name = StringTable.Lookup(88284)
            .Anchor = PASS_15.Enums._OutLineTop.Means
            .Resize(15)
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549923)
                ' The eight entries reuse other groups' Name ids (Non-Inferiority, Superiority,
                ' Equivalence, Conditional Power and others) as entry Names. This is how those
                ' groups' mirror sections above find their values.
                .Resize(8)
                SubIndex2 = 0
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549009)
                    .Title = JoinIntegers(New Integer() {109, 400, 198, 164, 187})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549940)
                    .Title = JoinIntegers(New Integer() {198})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549561)
                    .Title = JoinIntegers(New Integer() {7, 6, 439})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549044)
                    .Title = JoinIntegers(New Integer() {204})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549075)
                    .Title = JoinIntegers(New Integer() {148})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549122)
                    .Title = JoinIntegers(New Integer() {369})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549967)
                    .Title = JoinIntegers(New Integer() {292})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549253)
                    .Title = JoinIntegers(New Integer() {106})
                End With
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                ' Nine entries, laid out much like the first section. It adds a 548953-named
                ' entry, which is the Cluster Randomized group's id.
                .Name = StringTable.Lookup(549996)
                .Resize(9)
                SubIndex2 = 0
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549009)
                    .Title = JoinIntegers(New Integer() {155, 401, 200, 438})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549940)
                    .Title = JoinIntegers(New Integer() {200})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549561)
                    .Title = JoinIntegers(New Integer() {9, 8})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549044)
                    .Title = JoinIntegers(New Integer() {204})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549075)
                    .Title = JoinIntegers(New Integer() {148})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549122)
                    .Title = JoinIntegers(New Integer() {364, 201})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(548953)
                    .Title = JoinIntegers(New Integer() {438})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549967)
                    .Title = JoinIntegers(New Integer() {292})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549253)
                    .Title = JoinIntegers(New Integer() {104})
                End With
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(550021)
                ' Fifteen entries, the most in any section. Several Titles overlap one another:
                ' 430 to 435 appear in two or more of them, and the roll-up keeps every copy in
                ' the joined Label.
                .Resize(15)
                SubIndex2 = 0
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(550064)
                    ' The first Title gathers leading values from several later entries in this
                    ' same section, such as 175, 202, 251 and 382. It is typed separately from
                    ' them, not computed.
                    .Title = JoinIntegers(New Integer() {388, 389, 399, 202, 175, 251, 382, 341})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(550103)
                    .Title = JoinIntegers(New Integer() {394, 395})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549940)
                    .Title = JoinIntegers(New Integer() {175})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(550142)
                    ' Every value from 430 to 435 here also appears in the 550163 entry two lines
                    ' below and in the Rates group sections. Changes to one array do not propagate
                    ' to the others.
                    .Title = JoinIntegers(New Integer() {251, 250, 430, 432, 150, 431, 433, 249, 434, 435, 382})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(550163)
                    .Title = JoinIntegers(New Integer() {202, 175, 165, 349, 186, 430, 431, 434, 346, 432, 433, 435})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549561)
                    .Title = JoinIntegers(New Integer() {11, 10})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549044)
                    .Title = JoinIntegers(New Integer() {205, 250, 430, 432, 342, 44})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549075)
                    .Title = JoinIntegers(New Integer() {149, 150, 431, 433, 343})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549122)
                    .Title = JoinIntegers(New Integer() {245, 249, 203, 434, 435, 344})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(548953)
                    ' {341,416,342,343,344} is repeated as the whole Label of the next section
                    ' (550274), so this Means group holds the same array twice.
                    .Title = JoinIntegers(New Integer() {341, 416, 342, 343, 344})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(550194)
                    .Title = JoinIntegers(New Integer() {324})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(550239)
                    .Title = JoinIntegers(New Integer() {291, 108})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549890)
                    ' Identical to the Group Sequential group's first section Label,
                    ' {139,43,45,44}.
                    .Title = JoinIntegers(New Integer() {139, 43, 45, 44})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549967)
                    .Title = JoinIntegers(New Integer() {293})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549253)
                    .Title = JoinIntegers(New Integer() {105})
                End With
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(550274)
                ' Same array as the 548953 entry two blocks up. As a label-backed section it
                ' passes the string to the Caption directly rather than through an entry.
                .Label = JoinIntegers(New Integer() {341, 416, 342, 343, 344})
            End With
            SubIndex1 = SubIndex1 + 1
            ' Five entries. Those named 549044, 549075, 549122 and 549253 supply the
            ' Non-Inferiority, Superiority, Equivalence and Conditional Power mirrors ({207,248},
            ' {151,152}, {246,247}, {103}).
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(550335)
                .Resize(5)
                SubIndex2 = 0
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549009)
                    .Title = JoinIntegers(New Integer() {206, 252})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549044)
                    .Title = JoinIntegers(New Integer() {207, 248})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549075)
                    .Title = JoinIntegers(New Integer() {151, 152})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549122)
                    .Title = JoinIntegers(New Integer() {246, 247})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549253)
                    .Title = JoinIntegers(New Integer() {103})
                End With
            End With
            SubIndex1 = SubIndex1 + 1
            ' Four entries. Their Titles {258,259}, {153,154} and {256,257} reappear inside the
            ' mirror Labels of Non-Inferiority, Superiority and Equivalence.
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(550382)
                .Resize(4)
                SubIndex2 = 0
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549009)
                    .Title = JoinIntegers(New Integer() {380, 381, 357, 358})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549044)
                    .Title = JoinIntegers(New Integer() {258, 259})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549075)
                    .Title = JoinIntegers(New Integer() {153, 154})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549122)
                    .Title = JoinIntegers(New Integer() {256, 257})
                End With
            End With
            SubIndex1 = SubIndex1 + 1
            ' Five entries. Two of them (Names 383329 and 409871) have the same Names as
            ' label-backed sections further down this group, with matching arrays.
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(550447)
                .Resize(5)
                SubIndex2 = 0
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(550494)
                    ' Twelve values in the written order. The roll-up places this Title first in
                    ' the section Label, before the four shorter Titles that follow.
                    .Title = JoinIntegers(New Integer() {117, 404, 301, 300, 360, 356, 350, 355, 357, 358, 380, 381})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(383329)
                    .Title = JoinIntegers(New Integer() {107})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549940)
                    .Title = JoinIntegers(New Integer() {302, 303, 304, 300, 242, 243})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(409871)
                    ' Same array as the label-backed 409871 section further down this group,
                    ' {157,242,243,244,185,360,350,355}.
                    .Title = JoinIntegers(New Integer() {157, 242, 243, 244, 185, 360, 350, 355})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(550163)
                    .Title = JoinIntegers(New Integer() {301, 302, 303, 304, 300, 242, 243, 244})
                End With
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(550519)
                .Label = JoinIntegers(New Integer() {124, 405, 125, 390, 288})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(409871)
                ' Duplicates the 409871 entry Title in the seventh section, so this Caption
                ' carries that string twice: once inside the seventh section's joined Label and
                ' once here.
                .Label = JoinIntegers(New Integer() {157, 242, 243, 244, 185, 360, 350, 355})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(383329)
                .Label = JoinIntegers(New Integer() {107})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(550239)
                .Label = JoinIntegers(New Integer() {390, 291, 108, 288, 356, 350, 355, 357, 358, 380, 381})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(550576)
                .Label = JoinIntegers(New Integer() {288, 324})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(550601)
                .Label = JoinIntegers(New Integer() {297, 169, 167})
            End With
            SubIndex1 = SubIndex1 + 1
            ' The five entries are Named with the ids of Means sections 1 to 3 (549923, 549996,
            ' 550021) and of 550638 and 409871. The id 549940 is the Nonparametric group's Name.
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549940)
                .Resize(5)
                SubIndex2 = 0
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    ' Close to, but not the same as, the Nonparametric group's 549923 section
                    ' Label, which adds 439. The two are independent arrays.
                    .Name = StringTable.Lookup(549923)
                    .Title = JoinIntegers(New Integer() {109, 198, 204, 148})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549996)
                    .Title = JoinIntegers(New Integer() {155, 200, 201})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(550021)
                    .Title = JoinIntegers(New Integer() {175, 202, 205, 203, 43, 45, 44})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(550638)
                    .Title = JoinIntegers(New Integer() {302, 303, 304, 300})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(409871)
                    .Title = JoinIntegers(New Integer() {242, 243})
                End With
            End With
            SubIndex1 = SubIndex1 + 1
            ' 550665 is the Tools group's Name id. Its Label {199,75,137,72} is one of three such
            ' sections whose values together make up the Tools Caption.
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(550665)
                .Label = JoinIntegers(New Integer() {199, 75, 137, 72})
            End With
        End With

        'Micro Array
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        ' Micro Array has no sections. Its Caption is set here directly, and the roll-up has no
        ' sections of it to join.
        With Data.Groups(TopIndex)
            .Name = StringTable.Lookup(550676)
            .Anchor = PASS_15.Enums._OutLineTop.MicroArray
            ' 292 and 293 are the 549967-named entry Titles in the first three Means sections, and
            ' 382 appears in the third Means section's Titles; they are copied by hand.
            .Caption = JoinIntegers(New Integer() {292, 293, 382, 368})
        End With

        'Non-Inferiority
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        ' Non-Inferiority has the same four-section layout as Equivalence and Superiority, with
        ' section Names 88284, 549288, 549176 and 549209.
        With Data.Groups(TopIndex)
            .Name = StringTable.Lookup(549044)
            .Anchor = PASS_15.Enums._OutLineTop.NonInferiority
            .Resize(4)
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(88284)
                ' The union of the 549044-named entry Titles in the Means sections, minus 430 and
                ' 432, which sit in the 549176 section below.
                .Label = JoinIntegers(New Integer() {204, 205, 250, 207, 248, 258, 259, 342, 44})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549288)
                ' The 549044-named Titles of the first four Proportions sections ({352},
                ' {235,236}, {223,224,225}, {231,232}) followed by 51, 52 and 53, which also occur
                ' in the Proportions Group Sequential entry.
                .Label = JoinIntegers(New Integer() {352, 235, 236, 223, 224, 225, 231, 232, 51, 52, 53})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549176)
                .Label = JoinIntegers(New Integer() {430, 432})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549209)
                ' {5, 93, 98} matches the 549044-named entry in the Survival entry list.
                .Label = JoinIntegers(New Integer() {5, 93, 98})
            End With
        End With

        'Nonparametric
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        ' Nonparametric has eight label-backed sections. The Names of the first three are the
        ' Means section ids, and the last is the Tolerance Intervals group id (550697).
        With Data.Groups(TopIndex)
            .Name = StringTable.Lookup(549940)
            .Anchor = PASS_15.Enums._OutLineTop.Nonparametric
            .Resize(8)
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549923)
                ' Near copy of the 549923 entry under the fourteenth Means section. This array has
                ' an extra 439, so the two strings can differ.
                .Label = JoinIntegers(New Integer() {109, 198, 204, 148, 439})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549996)
                .Label = JoinIntegers(New Integer() {155, 200, 204, 148, 201})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(550021)
                .Label = JoinIntegers(New Integer() {175, 202, 205, 149, 203, 43, 45, 44})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(550638)
                .Label = JoinIntegers(New Integer() {302, 303, 304, 300})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(409871)
                .Label = JoinIntegers(New Integer() {242, 243})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(232574)
                .Label = JoinIntegers(New Integer() {312, 313, 314})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549542)
                .Label = JoinIntegers(New Integer() {308, 309, 310})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(550697)
                ' {412} is one of the six values in the Tolerance Intervals Caption, typed there
                ' again.
                .Label = JoinIntegers(New Integer() {412})
            End With
        End With

        'Normality
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        ' Normality is a caption-only group like Micro Array. 289 also forms the Label of
        ' Simulation's 551587 section.
        With Data.Groups(TopIndex)
            .Name = StringTable.Lookup(550736)
            .Anchor = PASS_15.Enums._OutLineTop.Normality
            .Caption = JoinIntegers(New Integer() {289, 439})
        End With

        'Proportions
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        ' Proportions has 14 sections. The first four and the eleventh are entry-backed, and the
        ' rest are label-backed.
        With Data.Groups(TopIndex)
            .Name = StringTable.Lookup(549288)
            .Anchor = PASS_15.Enums._OutLineTop.Proportions
            .Resize(14)
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(550755)
                ' Nine entries. The ones named 549044, 549075 and 549122 feed the Proportions
                ' mirrors under Non-Inferiority, Superiority and Equivalence, and the 549890 and
                ' 549253 ones feed Group Sequential and Conditional Power.
                .Resize(9)
                SubIndex2 = 0
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549009)
                    .Title = JoinIntegers(New Integer() {351, 403, 370, 424, 425})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549561)
                    .Title = JoinIntegers(New Integer() {16, 131})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549044)
                    .Title = JoinIntegers(New Integer() {352})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549075)
                    .Title = JoinIntegers(New Integer() {354})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549122)
                    .Title = JoinIntegers(New Integer() {353})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549890)
                    ' Together with the 549890 Title of the third section, this reproduces the
                    ' Group Sequential group's 549288 Label exactly.
                    .Title = JoinIntegers(New Integer() {383, 160, 134, 162})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(550784)
                    .Title = JoinIntegers(New Integer() {424, 425})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(390891)
                    .Title = JoinIntegers(New Integer() {132})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549253)
                    .Title = JoinIntegers(New Integer() {102})
                End With
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(550807)
                ' Only three entries here, with no 549075 entry. Superiority's Proportions mirror
                ' therefore has no contribution from this section.
                .Resize(3)
                SubIndex2 = 0
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549009)
                    .Title = JoinIntegers(New Integer() {365, 437, 115, 418, 419})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549044)
                    .Title = JoinIntegers(New Integer() {235, 236})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549122)
                    .Title = JoinIntegers(New Integer() {237, 238})
                End With
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(550878)
                ' Nine entries, including 550239 and 550933. Both ids reappear below as
                ' label-backed sections with the same arrays ({296} and {253}).
                .Resize(9)
                SubIndex2 = 0
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549009)
                    .Title = JoinIntegers(New Integer() {359, 402})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549561)
                    .Title = JoinIntegers(New Integer() {22, 23, 24})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549044)
                    .Title = JoinIntegers(New Integer() {223, 224, 225})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549075)
                    .Title = JoinIntegers(New Integer() {220, 221, 222})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549122)
                    .Title = JoinIntegers(New Integer() {226, 227, 228})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(550239)
                    .Title = JoinIntegers(New Integer() {296})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(550933)
                    .Title = JoinIntegers(New Integer() {253})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549890)
                    .Title = JoinIntegers(New Integer() {140, 46, 51, 52, 53, 55, 56, 57})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549253)
                    .Title = JoinIntegers(New Integer() {101})
                End With
            End With
            SubIndex1 = SubIndex1 + 1
            ' Identical, entry for entry, to the second Cluster Randomized section (549145). The
            ' copies are independent.
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(550954)
                .Resize(4)
                SubIndex2 = 0
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549009)
                    .Title = JoinIntegers(New Integer() {366, 415, 437})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549044)
                    .Title = JoinIntegers(New Integer() {231, 232})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549075)
                    .Title = JoinIntegers(New Integer() {146, 147})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549122)
                    .Title = JoinIntegers(New Integer() {233, 234})
                End With
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(551027)
                .Label = JoinIntegers(New Integer() {114})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(550239)
                .Label = JoinIntegers(New Integer() {296})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(409871)
                .Label = JoinIntegers(New Integer() {408})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(550933)
                .Label = JoinIntegers(New Integer() {253})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(238292)
                .Label = JoinIntegers(New Integer() {40})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(551100)
                .Label = JoinIntegers(New Integer() {184})
            End With
            SubIndex1 = SubIndex1 + 1
            ' Four entries, identical in Names and Titles to the 388206 section under Regression.
            ' Each copy is separate, so both must be changed together to stay equal.
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(388206)
                .Resize(4)
                SubIndex2 = 0
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(551139)
                    .Title = JoinIntegers(New Integer() {384, 385, 386})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(551180)
                    .Title = JoinIntegers(New Integer() {391, 392, 393})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(551241)
                    .Title = JoinIntegers(New Integer() {123})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(551292)
                    .Title = JoinIntegers(New Integer() {418, 419})
                End With
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549706)
                .Label = JoinIntegers(New Integer() {41, 321})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549450)
                .Label = JoinIntegers(New Integer() {182, 181, 183, 420, 421, 422})
            End With
            SubIndex1 = SubIndex1 + 1
            ' One of the three 550665-named sections whose values make up the Tools Caption:
            ' {138,144,80,72}.
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(550665)
                .Label = JoinIntegers(New Integer() {138, 144, 80, 72})
            End With
        End With

        'Quality Control
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        ' Quality Control is caption-only. 325 and 326 match the Confidence Intervals 549352
        ' section, and 63 and 64 match the Simulation 549352 section; 549352 is this group's Name
        ' id.
        With Data.Groups(TopIndex)
            .Name = StringTable.Lookup(549352)
            .Anchor = PASS_15.Enums._OutLineTop.QualityControl
            .Caption = JoinIntegers(New Integer() {370, 371, 63, 64, 325, 326})
        End With

        'Rates
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        ' Rates has nine label-backed sections. The first seven are Named with other groups' ids,
        ' and the last two split the union of those seven arrays between them.
        With Data.Groups(TopIndex)
            .Name = StringTable.Lookup(549176)
            .Anchor = PASS_15.Enums._OutLineTop.Rates
            .Resize(9)
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549009)
                ' {187,349,186,346}. 346 is held back from the 551355 section below and goes to
                ' the 551382 section instead.
                .Label = JoinIntegers(New Integer() {187, 349, 186, 346})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549044)
                .Label = JoinIntegers(New Integer() {430, 432})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549075)
                .Label = JoinIntegers(New Integer() {431, 433})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549122)
                .Label = JoinIntegers(New Integer() {434, 435})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(548953)
                .Label = JoinIntegers(New Integer() {347, 417, 436})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(413036)
                .Label = JoinIntegers(New Integer() {163})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(390891)
                .Label = JoinIntegers(New Integer() {132})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(551355)
                ' With the next section this forms an exact split of the fifteen values in the
                ' seven sections above. This one holds eleven of them, and the next holds 346,
                ' 432, 433 and 435. Adding a value to a section above means deciding which of the
                ' two gets it.
                .Label = JoinIntegers(New Integer() {187, 349, 186, 430, 431, 434, 347, 417, 436, 163, 132})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(551382)
                ' The remaining four values, so that the two summary sections together cover the
                ' seven sections above with no value repeated between them.
                .Label = JoinIntegers(New Integer() {346, 432, 433, 435})
            End With
        End With

        'Regression
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        ' Regression has nine sections. Only the fifth (388206) is entry-backed, and it is
        ' identical to the Proportions 388206 section.
        With Data.Groups(TopIndex)
            .Name = StringTable.Lookup(549422)
            .Anchor = PASS_15.Enums._OutLineTop.Regression
            .Resize(9)
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(57482)
                .Label = JoinIntegers(New Integer() {133, 25, 361, 362})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(528157)
                .Label = JoinIntegers(New Integer() {407, 406})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(412153)
                ' {161} with Name 412153 is repeated under Survival with the same id and array.
                .Label = JoinIntegers(New Integer() {161})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(413036)
                .Label = JoinIntegers(New Integer() {163})
            End With
            SubIndex1 = SubIndex1 + 1
            ' Same four entries as the 388206 section in Proportions. The roll-up joins them into
            ' this section's Label exactly as it does there.
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(388206)
                .Resize(4)
                SubIndex2 = 0
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(551139)
                    .Title = JoinIntegers(New Integer() {384, 385, 386})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(551180)
                    .Title = JoinIntegers(New Integer() {391, 392, 393})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(551241)
                    .Title = JoinIntegers(New Integer() {123})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(551292)
                    .Title = JoinIntegers(New Integer() {418, 419})
                End With
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(367175)
                .Label = JoinIntegers(New Integer() {67})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(551427)
                .Label = JoinIntegers(New Integer() {323})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(551482)
                .Label = JoinIntegers(New Integer() {367, 368})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549383)
                ' Same id and array as the 549383 section under Confidence Intervals.
                .Label = JoinIntegers(New Integer() {340})
            End With
        End With

        'Diagnostic Tests
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        ' Diagnostic Tests is caption-only. 322 is also the Label of the Confidence Intervals
        ' 549443 section, and 549443 is this group's Name id.
        With Data.Groups(TopIndex)
            .Name = StringTable.Lookup(549443)
            .Anchor = PASS_15.Enums._OutLineTop.DiagnosticTests
            .Caption = JoinIntegers(New Integer() {158, 159, 322})
        End With

        'Simulation
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        ' Simulation has eight sections. Only the third (Name 88284, the Means group id) is
        ' entry-backed.
        With Data.Groups(TopIndex)
            .Name = StringTable.Lookup(551529)
            .Anchor = PASS_15.Enums._OutLineTop.Simulation
            .Resize(8)
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(421820)
                .Label = JoinIntegers(New Integer() {199})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(232574)
                .Label = JoinIntegers(New Integer() {311, 312, 313, 314})
            End With
            SubIndex1 = SubIndex1 + 1
            ' Five entries Named with the Means section ids (549923, 549996, 550021), 551550 and
            ' the Group Sequential id. Each holds a subset of values used under Means.
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(88284)
                .Resize(5)
                SubIndex2 = 0
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549923)
                    .Title = JoinIntegers(New Integer() {198})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549996)
                    .Title = JoinIntegers(New Integer() {200, 201})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(550021)
                    .Title = JoinIntegers(New Integer() {202, 175, 203})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(551550)
                    ' The longest Title here at nine values. It ends with 288, which Means also
                    ' uses in several label-backed sections.
                    .Title = JoinIntegers(New Integer() {301, 302, 303, 304, 300, 242, 243, 244, 288})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549890)
                    .Title = JoinIntegers(New Integer() {43, 45, 44})
                End With
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(551587)
                .Label = JoinIntegers(New Integer() {289})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549288)
                ' {46,51,52,53,55,56,57} is the Group Sequential Proportions Label without 383,
                ' 140, 160, 134 and 162.
                .Label = JoinIntegers(New Integer() {46, 51, 52, 53, 55, 56, 57})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549352)
                .Label = JoinIntegers(New Integer() {63, 64})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549209)
                .Label = JoinIntegers(New Integer() {410, 397})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549542)
                .Label = JoinIntegers(New Integer() {306, 307, 308, 309, 310})
            End With
        End With

        'Superiority
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        ' Superiority has the same layout as Non-Inferiority and Equivalence, with sections Named
        ' 88284, 549288, 549176 and 549209.
        With Data.Groups(TopIndex)
            .Name = StringTable.Lookup(549075)
            .Anchor = PASS_15.Enums._OutLineTop.Superiority
            .Resize(4)
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(88284)
                ' The union of the 549075-named entry Titles in the Means sections, minus 431 and
                ' 433, which are in the 549176 section below.
                .Label = JoinIntegers(New Integer() {148, 149, 150, 151, 152, 153, 154, 343})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549288)
                ' The 549075-named Proportions Titles ({354}, {220,221,222}, {146,147}) followed
                ' by 55, 56 and 57 from the Proportions Group Sequential entry.
                .Label = JoinIntegers(New Integer() {354, 220, 221, 222, 146, 147, 55, 56, 57})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549176)
                .Label = JoinIntegers(New Integer() {431, 433})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549209)
                ' {94, 97} matches the 549075-named entry in the Survival entry list.
                .Label = JoinIntegers(New Integer() {94, 97})
            End With
        End With

        'Survival
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        ' Survival has eight sections, and only the second is entry-backed. Its entries are the
        ' source for the 549209-named sections in six other groups.
        With Data.Groups(TopIndex)
            .Name = StringTable.Lookup(549209)
            .Anchor = PASS_15.Enums._OutLineTop.Survival
            .Resize(8)
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(551618)
                .Label = JoinIntegers(New Integer() {348, 363})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(551655)
                ' Eight entries, each Named with a group id: Non-Inferiority, Superiority,
                ' Equivalence, Group Sequential, Cluster Randomized, Conditional Power, plus
                ' 549009 and 551694. Each Title equals the Label of the 549209 section in the
                ' group with that id.
                .Resize(8)
                SubIndex2 = 0
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549009)
                    ' This first Title collects values from the entries below (92, 99, 69, 345,
                    ' 410, 396), but it is a separate hand-typed array, not derived from them.
                    .Title = JoinIntegers(New Integer() {396, 410, 92, 99, 69, 345})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549044)
                    .Title = JoinIntegers(New Integer() {5, 93, 98})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549075)
                    .Title = JoinIntegers(New Integer() {94, 97})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549122)
                    .Title = JoinIntegers(New Integer() {95, 96})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549890)
                    .Title = JoinIntegers(New Integer() {141, 397})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(551694)
                    .Title = JoinIntegers(New Integer() {69})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(548953)
                    .Title = JoinIntegers(New Integer() {345})
                End With
                SubIndex2 = SubIndex2 + 1
                With .Entries(SubIndex2)
                    .Name = StringTable.Lookup(549253)
                    .Title = JoinIntegers(New Integer() {100})
                End With
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(412153)
                .Label = JoinIntegers(New Integer() {161})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(551725)
                .Label = JoinIntegers(New Integer() {164, 165})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(549311)
                ' Same array as the 549209 section under Confidence Intervals. The two groups name
                ' each other's id.
                .Label = JoinIntegers(New Integer() {327, 328, 329, 330})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(367175)
                .Label = JoinIntegers(New Integer() {67})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(551760)
                .Label = JoinIntegers(New Integer() {135, 119})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(550665)
                ' The third 550665-named section ({305,72}). Together with the Means and
                ' Proportions ones it covers exactly the eight values of the Tools Caption.
                .Label = JoinIntegers(New Integer() {305, 72})
            End With
        End With

        'Tolerance Intervals
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        ' Tolerance Intervals is caption-only. 412 matches Nonparametric's 550697 section, and 424
        ' and 425 match the 550784 entry in the first Proportions section.
        With Data.Groups(TopIndex)
            .Name = StringTable.Lookup(550697)
            .Anchor = PASS_15.Enums._OutLineTop.ToleranceIntervals
            .Caption = JoinIntegers(New Integer() {411, 413, 414, 412, 424, 425})
        End With

        'Variances
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        ' Variances has four label-backed sections. Its first section equals the Confidence
        ' Intervals 549505 section, and its last equals the Simulation 549542 section.
        With Data.Groups(TopIndex)
            .Name = StringTable.Lookup(549542)
            .Anchor = PASS_15.Enums._OutLineTop.Variances
            .Resize(4)
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(551795)
                .Label = JoinIntegers(New Integer() {12, 13, 18})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(551840)
                .Label = JoinIntegers(New Integer() {142, 19, 20, 21})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(551865)
                .Label = JoinIntegers(New Integer() {143, 14, 15})
            End With
            SubIndex1 = SubIndex1 + 1
            With .Sections(SubIndex1)
                .Name = StringTable.Lookup(551892)
                .Label = JoinIntegers(New Integer() {306, 307, 308, 309, 310})
            End With
        End With

        'Tools
        TopIndex = TopIndex + 1 : SubIndex1 = 0
        With Data.Groups(TopIndex)
            .Name = StringTable.Lookup(550665)
            .Anchor = PASS_15.Enums._OutLineTop.Tools
            ' The set of values equals the union of the three 550665-named section Labels under
            ' Means, Proportions and Survival, in a different order. The Caption is set directly,
            ' so changes to those sections do not reach it.
            .Caption = JoinIntegers(New Integer() {138, 199, 80, 144, 72, 305, 137, 75})
        End With

        ' The roll-up pass. Its bounds come from Data.Capacity, each group's Level and each
        ' section's Position, not from TopIndex or the SubIndex counters. Those properties must
        ' agree with the Resize counts above for the loops to visit exactly the slots that were
        ' filled.
        For iTopCount = 1 To Data.Capacity
            ' For the six caption-only groups (Micro Array, Normality, Quality Control, Diagnostic
            ' Tests, Tolerance Intervals, Tools), the preset Caption is kept only if Level reports
            ' no sections for them.
            For iSubCount1 = 1 To Data.Groups(iTopCount).Level
                ' For a label-backed section this loop must find no entries, so that its preset
                ' Label passes through unchanged. An entry-backed section starts from whatever
                ' Label Resize left and gains each Title in order.
                For iSubCount2 = 1 To Data.Groups(iTopCount).Sections(iSubCount1).Position
                    ' This appends and never assigns. Running the roll-up a second time over the
                    ' same Data would add every Title again, so it belongs once, after a full
                    ' fill.
                    Data.Groups(iTopCount).Sections(iSubCount1).Label = Data.Groups(iTopCount).Sections(iSubCount1).Label + Data.Groups(iTopCount).Sections(iSubCount1).Entries(iSubCount2).Title
                    ' The separator is skipped only after the last entry. For Correlation's first
                    ' section, with two entries, the Label ends as Title1 + S + Title2, with no
                    ' trailing S.
                    If Not iSubCount2 = Data.Groups(iTopCount).Sections(iSubCount1).Position Then Data.Groups(iTopCount).Sections(iSubCount1).Label = Data.Groups(iTopCount).Sections(iSubCount1).Label + StringTable.Lookup(34324)
                Next iSubCount2
                ' This runs after the entry loop, so each section Label is complete before it is
                ' appended to the Caption. For Conditional Power the Caption becomes L1 + S + L2 +
                ' S + L3.
                Data.Groups(iTopCount).Caption = Data.Groups(iTopCount).Caption + Data.Groups(iTopCount).Sections(iSubCount1).Label
                ' The same rule applies one level up: no separator after the last section.
                ' Repeated values are not filtered, so an array shared by two sections (as in
                ' Means, sections 3 and 4) shows up twice in the Caption.
                If Not iSubCount1 = Data.Groups(iTopCount).Level Then Data.Groups(iTopCount).Caption = Data.Groups(iTopCount).Caption + StringTable.Lookup(34324)
            Next iSubCount1
        Next iTopCount

    End Sub

End Module
