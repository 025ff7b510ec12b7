' Turns the text definition of one screen into an array of panel items. The Select Case on Pass
' picks the loader that fills Term1 and sets n, and every loader is called with the same five
' arguments, so the parsing below does not depend on which one ran. Each item line is split into
' Term fields, and the numeric type in Term(2) decides which fields go into geometry, tag, tab
' index, caption, ComboList and the D array, which control codes are set, and which trailing
' fields are handed to ParameterParser. After its type branch, each parsed item's caption goes
' through a shared step that fills LblCaptionOut. Option Strict Off is what lets many string
' fields be assigned straight to the item's members with implicit conversion.
Option Strict Off
Option Explicit On

Partial Module LabelLayout

    ''' <summary>
    ''' Builds the panel items for the screen chosen by Pass. After the loader call,
    ''' Term1(0) is the first line and Term1(1) to Term1(n) hold one item each, so items(i) receives
    ''' item i. Lines too short to parse become entries with Type and Page -1.
    ''' </summary>
    Public Sub BuildPanelObjects(ByRef Pass As Integer, ByRef n As Integer, ByRef items() As SharedTypes.PanelObjType, ByRef PanelName As String, ByRef Terms As PanelState)
        ' Receives the second number of the width pair for types 0 and 30 when their caption
        ' starts with the flag marker; this value is not copied into the item.
        Dim Width1 As Integer
        ' Set from the header line Term1(0) through ParseNumber, or 0 when that line is empty; it
        ' also stays 0 when n is 0 or less, because locals start at 0 and the header is read only
        ' inside the n > 0 block.
        Dim Str1 As Integer
        ' i walks the items. Num starts at 8 for the header and grows by one for each item line,
        ' including short ones, and by one more in the branches for types such as 14, 16, 22, 38
        ' and 39. For example, three lines where one is type 14 leave Num at 12.
        Dim i, Num As Integer
        Dim j As Integer
        ' Value returned by ColumnParser.ParseFields for the current line; each type compares it
        ' with the index of its last fixed field to decide whether the optional trailing fields
        ' are read.
        Dim SpaceIdx As Integer
        Dim Term1() As String
        Dim Term2A As String
        ' Fields of the current item line, used from index 1. For most types: Term(1) tab index,
        ' Term(2) type, Term(3) page, Term(4) top, Term(5) left pair, Term(6) height, Term(7)
        ' width pair, Term(8) tag, Term(9) first D value; indices from 10 on depend on the type.
        Dim Term() As String
        ' Count returned by SplitFields for the type 83 caption field. TermKM(1) to TermKM(3) are
        ' read whatever this count is, so that field must split into at least three parts.
        Dim KMCount As Integer
        ' Length of the caption before the last eight characters are removed in the
        ' invisible-allowed branches.
        Dim Pos As Integer
        ' InStr positions of the two markers that enclose the alternate caption text. Both are
        ' 1-based, and 0 when the marker is absent.
        Dim Backslash As Integer
        Dim V20Paren As Integer

        ' Select Case runs only the first Case that matches, so a Pass value listed on a second
        ' Case line would never reach that branch. Each loader is expected to set n and fill Term1
        ' with the header line plus n item lines. If Pass matches no Case, Term1 stays Nothing and
        ' n keeps the caller's value, so a positive n would then fail when Term1(0) is read.
        Select Case Pass
            Case 396
                ScreenLayouts3.BuildFieldList(Pass, PanelName, n, Term1, Terms)
            Case 5
                LayoutBuilder6.BuildSheet(Pass, PanelName, n, Term1, Terms)
            Case 6, 7, 8, 9, 10, 11, 322
                LayoutTexts.PopulateLayoutStage(Pass, PanelName, n, Term1, Terms)
            Case 12, 13, 14, 15, 16
                ScreenLayouts2.BuildScreenLayout(Pass, PanelName, n, Term1, Terms)
            Case 18, 19, 20, 21
                LayoutModule.PopulateLayout(Pass, PanelName, n, Term1, Terms)
            Case 22, 23, 24
                LayoutBuilder3.BuildLayout(Pass, PanelName, n, Term1, Terms)
            ' Pass values 25, 26, 316 to 321 and 323 all reach PageLayouts3.ConfigurePage through
            ' three Case lines, while 322 goes to LayoutTexts. Moving a value between these three
            ' lines changes nothing, because they make the same call.
            Case 25, 26, 316, 317
                PageLayouts3.ConfigurePage(Pass, PanelName, n, Term1, Terms)
            Case 318, 319, 320
                PageLayouts3.ConfigurePage(Pass, PanelName, n, Term1, Terms)
            Case 321, 323
                PageLayouts3.ConfigurePage(Pass, PanelName, n, Term1, Terms)
            Case 27, 28, 29, 30, 31, 32, 33, 34, 35
                PageLayoutBuilder.BuildPage(Pass, PanelName, n, Term1, Terms)
            Case 40, 41, 42
                PageLayouts.BuildPage(Pass, PanelName, n, Term1, Terms)
            Case 43, 44, 45
                ButtonLabelTable.FillPanelItems(Pass, PanelName, n, Term1, Terms)
            Case 46, 51, 52, 53, 55, 56, 57
                ReportBuilder6.BuildReport(Pass, PanelName, n, Term1, Terms)
            Case 397, 410
                ScreenLayoutFactory.BuildScreen(Pass, PanelName, n, Term1, Terms)
            Case 63, 64, 67, 68, 69
                ScreenBuilder2.BuildScreen(Pass, PanelName, n, Term1, Terms)
            Case 66
                ChartPanelParser.ParsePanel(Pass, PanelName, n, Term1, Terms)
            ' DefaultPanelParser.ParsePanel is also reached from 119 to 121, 123, 151 and 152 on
            ' later Case lines. Adding a Pass value to any of them has the same effect.
            Case 92, 93, 94, 95, 96, 97, 98, 99
                DefaultPanelParser.ParsePanel(Pass, PanelName, n, Term1, Terms)
            Case 100, 101, 102, 103, 104, 105, 106, 107, 108, 109
                PassDialogLayouts.FillDialogItems(Pass, PanelName, n, Term1, Terms)
            Case 114, 115, 117, 118
                LayoutBuilder7.BuildControlLayout(Pass, PanelName, n, Term1, Terms)
            Case 119, 120, 121, 123
                DefaultPanelParser.ParsePanel(Pass, PanelName, n, Term1, Terms)
            Case 124, 125, 127, 235, 236, 237, 238
                ControlLayoutBuilder.BuildPageLayout(Pass, PanelName, n, Term1, Terms)
            Case 128, 139, 140, 141, 324
                ReportTemplates.LoadFormLayout(Pass, PanelName, n, Term1, Terms)
            Case 132, 133, 134, 135, 365
                StageDataLoader.LoadStageData(Pass, PanelName, n, Term1, Terms)
            Case 130, 131, 142, 143
                ScreenBuilder3.BuildFormFields(Pass, PanelName, n, Term1, Terms)
            Case 146, 147, 231, 232, 233, 234
                LayoutBuilder2.BuildLayout(Pass, PanelName, n, Term1, Terms)
            Case 148
                DialogFactory.BuildControls(Pass, PanelName, n, Term1, Terms)
            Case 149, 150
                SheetLayouts.BuildSheet(Pass, PanelName, n, Term1, Terms)
            Case 151, 152
                DefaultPanelParser.ParsePanel(Pass, PanelName, n, Term1, Terms)
            Case 153, 154
                PageLayouts4.FillPageLayout(Pass, PanelName, n, Term1, Terms)
            Case 155
                PassDialogLayouts.FillDialogItems(Pass, PanelName, n, Term1, Terms)
            Case 157, 169, 254, 255, 297, 366, 415, 416, 417
                LayoutBuilder4.BuildLayout(Pass, PanelName, n, Term1, Terms)
            Case 158, 159, 199, 250, 252
                SheetLayouts.BuildSheet(Pass, PanelName, n, Term1, Terms)
            Case 160, 161, 162, 163
                ReportLayouts.BuildLayout(Pass, PanelName, n, Term1, Terms)
            Case 164, 165, 167
                ResourceTableBuilder.BuildStringTable(Pass, PanelName, n, Term1, Terms)
            Case 166
                ReportBuilder3.BuildReport(Pass, PanelName, n, Term1, Terms)
            Case 175
                PassDialogLayouts.FillDialogItems(Pass, PanelName, n, Term1, Terms)
            Case 181, 182, 183, 184, 185, 186, 187, 346
                DialogFactory.BuildPanel(Pass, PanelName, n, Term1, Terms)
            Case 204, 205, 206, 207, 351, 352, 353, 354
                DialogFactory.BuildControls(Pass, PanelName, n, Term1, Terms)
            Case 220, 221, 222, 223, 224, 225, 226, 227, 228, 359
                LayoutBuilder8.BuildLayout(Pass, PanelName, n, Term1, Terms)
            Case 198, 248
                LayoutBuilder2.BuildLayout(Pass, PanelName, n, Term1, Terms)
            Case 200, 201, 202, 203
                LayoutScreens.PopulateScreen(Pass, PanelName, n, Term1, Terms)
            Case 242, 243, 244
                ScreenLayout.BuildScreen(Pass, PanelName, n, Term1, Terms)
            Case 245, 246, 247, 364, 369
                PageLayouts2.PopulateRowLabels(Pass, PanelName, n, Term1, Terms)
            Case 249, 251, 253
                ScreenBuilder.BuildScreen(Pass, PanelName, n, Term1, Terms)
            Case 256, 257, 258, 259
                PageLayouts4.FillPageLayout(Pass, PanelName, n, Term1, Terms)
            Case 288, 289
                FormLayoutModule.BuildLayout(Pass, PanelName, n, Term1, Terms)
            Case 291, 296
                LayoutBuilder10.BuildPageLayout(Pass, PanelName, n, Term1, Terms)
            Case 292, 293
                ReportLayoutModule.FillLayoutItems(Pass, PanelName, n, Term1, Terms)
            Case 300, 301, 302, 303, 304
                LayoutFactory.PopulateLayout(Pass, PanelName, n, Term1, Terms)
            Case 306, 307, 308, 309, 310
                ControlBuilder.PopulateLayout(Pass, PanelName, n, Term1, Terms)
            Case 311, 312, 313, 314
                FormLayouts.BuildFormLayout(Pass, PanelName, n, Term1, Terms)
            Case 315
                FormLayouts.BuildFormLayout(Pass, PanelName, n, Term1, Terms)
            Case 325, 326
                TextTableBuilder.FillTextTable(Pass, PanelName, n, Term1, Terms)
            Case 327, 328, 329, 330
                PageDefinitions.FillPage(Pass, PanelName, n, Term1, Terms)
            Case 340, 341, 342, 343, 344, 345, 347, 348, 349
                LayoutBuilder.BuildLayout(Pass, PanelName, n, Term1, Terms)
            Case 350, 355, 356, 357, 358
                ReportTables.BuildRows(Pass, PanelName, n, Term1, Terms)
            Case 360, 361, 362, 363, 367, 368
                PageBuilder.BuildPage(Pass, PanelName, n, Term1, Terms)
            Case 370, 371
                LayoutPresets.BuildLayout(Pass, PanelName, n, Term1, Terms)
            Case 380, 381, 382, 383, 384, 385, 386, 388, 389
                ButtonLayout.BuildScreenSettings(Pass, PanelName, n, Term1, Terms)
            Case 390, 391, 392, 393, 394, 395, 399
                LayoutBuilder9.BuildLayout(Pass, PanelName, n, Term1, Terms)
            Case 400, 401, 402, 403, 404, 405, 406, 407
                ScreenLayouts.BuildScreen(Pass, PanelName, n, Term1, Terms)
            Case 408
                LayoutBuilder5.BuildPageLayout(Pass, PanelName, n, Term1, Terms)
            Case 411, 412, 413, 414, 418, 419
                ReportLayouts2.LoadLayoutStrings(Pass, PanelName, n, Term1, Terms)
            Case 420, 421, 422
                FormLayoutBuilder.FillFormLayout(Pass, PanelName, n, Term1, Terms)
            Case 424, 425
                LayoutModule2.BuildLayout(Pass, PanelName, n, Term1, Terms)
            Case 430, 431, 432, 433, 434, 435, 436, 437, 438, 439
                MeterPanelParser.ParsePanel(Pass, PanelName, n, Term1, Terms)
        End Select

        ' n is the count the loader left, so the header and item lines are read only when the
        ' loader reported at least one item.
        If n > 0 Then
            ' ReDim without Preserve drops whatever the caller passed in items. When n is 0 or
            ' less, items is left as passed and the item loop does not run.
            ReDim items(n) ' to store panel info
            ' items(0) to items(n) each get MParent 5, Parent sized 0 to 5 and ControlType sized 0
            ' to 3. The branches below use ControlType(1) to ControlType(3), so a type needing a
            ' fourth control code would need this bound raised. items(0) gets nothing more,
            ' because the parsing loop starts at 1.
            For i = 0 To n
                With items(i)
                    .MParent = 5
                    ReDim .Parent(.MParent)
                    ReDim .ControlType(3)
                End With
            Next i
            Num = 8 'first line
            ' Len returns 0 for a Nothing string as well as for an empty one, so a header that is
            ' Nothing also yields Str1 = 0 rather than a ParseNumber call.
            If Len(Term1(0)) > 0 Then
                Str1 = CInt(NumericConverter.ParseNumber(Term1(0)))
            Else
                Str1 = 0
            End If
        End If

        ' Term1 must hold at least n+1 entries. Each line either fills items(i) through the type
        ' branches or, when too short, becomes a placeholder in the Else branch at the bottom.
        For i = 1 To n
            ' Set before the length test, so placeholder entries for short lines get Enabled 1 and
            ' Disabled 0 as well.
            items(i).Enabled = 1
            items(i).Disabled = 0
            Num += 1
            ' A line of zero or one character, such as an empty line or a lone digit, skips
            ' parsing and becomes a Type -1 placeholder.
            If Len(Term1(i)) > 1 Then
                ' The first four characters are compared with the prefix marker. On a match they
                ' are removed before the fields are split, so the field positions below are the
                ' same with or without the prefix.
                If (Left(Term1(i), 4) = StringTable.Lookup(320070)) Then
                    items(i).NewVersion = 1
                    ' Keeps all but the first four characters; for example, a 20-character line
                    ' keeps its last 16.
                    Term1(i) = Right(Term1(i), Term1(i).Length - 4)
                Else
                    items(i).NewVersion = 1
                End If
                ' ReDim drops the previous line's fields before ParseFields refills Term for this
                ' line.
                ReDim Term(1)
                ' After this call, Term must reach every fixed index the chosen branch reads (up
                ' to Term(17), or Term(31) for type 39), whatever SpaceIdx is. Only the trailing
                ' optional fields are guarded by SpaceIdx checks.
                SpaceIdx = ColumnParser.ParseFields(Term1(i), StringTable.Lookup(33410), Term, 8, 1)
                ' Str puts a leading space before a non-negative number, so for i = 3 the suffix
                ' ends in " 3". The types that copy Term(8) into Tag therefore carry the item
                ' index; types 22 and 73 take Tag from Term(4) and Term(6) and do not.
                Term(8) = Term(8) & StringTable.Lookup(87131) & Str(i)
                With items(i)
                    ' Type from Term(2) selects the branch below; a value with no branch falls to
                    ' Case Else. Page is read the same way for every parsed line.
                    .Type = CInt(NumericConverter.ParseNumber(Term(2)))
                    .Page = CInt(NumericConverter.ParseNumber(Term(3)))
                    ' Each branch sets NumControls and the ControlType slots, sizes V and D to
                    ' Nd+1 entries, then reads its fields. In combo-style types (1, 40, 4, 41, 42,
                    ' 70, 80, 81 to 83, 43 to 45), Term(10) holds ComboList, so the caption moves
                    ' to Term(11) and the optional fields move up by one.
                    Select Case .Type
                        Case 0, 30
                            .NumControls = 2
                            .ControlType(1) = 2
                            .ControlType(2) = 14
                            .Nd = 0
                            ReDim .V(.Nd), .D(.Nd)
                            Term2A = Trim(Term(10))
                            ' When Term(10) starts with the marker, LblFlag becomes 1 and the
                            ' caption loses that first character; a 5-character Term2A gives a
                            ' 4-character caption. The width pair then fills Width and Width1, and
                            ' LblWidth is left unset. Without the marker, the pair fills LblWidth
                            ' and then Width.
                            If Left(Term2A, 1) = StringTable.Lookup(297702) Then
                                .LblFlag = 1
                                .LblCaption = Right(Term2A, Len(Term2A) - 1)
                                Call ParseRangePair(Term(7), .Width, Width1)
                            Else
                                .LblFlag = 0
                                .LblCaption = Term2A
                                Call ParseRangePair(Term(7), .LblWidth, .Width)
                            End If
                            ' Option Strict Off lets this string be assigned with an implicit
                            ' conversion. If Top is numeric, text that does not convert raises
                            ' InvalidCastException. The same applies to other direct assignments
                            ' from Term, such as TabIndex from Term(1) and, in several types,
                            ' Height from Term(6).
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            .Height = CInt(NumericConverter.ParseNumber(Term(6)))
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            ' D(0) goes through ReplaceSeparator here. Several other types copy
                            ' Term(9) or Term(5) into D(0) unchanged or through CInt instead.
                            .D(0) = ReplaceSeparator(Term(9))
                            ' StoreReps receives the whole items array and index i rather than the
                            ' item, and is called after this item's own fields are set. With
                            ' SpaceIdx 10 or less, Term(11) is not read.
                            If SpaceIdx > 10 Then Call ParameterParser.StoreReps(Term(11), i, items)
                        ' Types 1 and 40 set one control code and no Height; Term(10) is read as
                        ' ComboList and the caption comes from Term(11).
                        Case 1, 40
                            .Nd = 0
                            .NumControls = 1
                            .ControlType(1) = 0
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            .ComboList = CInt(NumericConverter.ParseNumber(Term(10)))
                            .D(0) = ReplaceSeparator(Term(9))
                            .LblCaption = Trim(Term(11))
                            ' Term(12) goes to StoreReps and Term(13) to StoreTaggedReps, each
                            ' only when SpaceIdx shows that field is present. StoreTaggedReps
                            ' receives the item itself rather than the array and index.
                            If SpaceIdx > 11 Then Call ParameterParser.StoreReps(Term(12), i, items)
                            If SpaceIdx > 12 Then
                                Call ParameterParser.StoreTaggedReps(Term(13), items(i))
                            End If
                            ' Called last in this branch, after both optional parsers. Among the
                            ' combo-style types, only 1, 40, 4, 41 and 80 call UpdateTrialDisable;
                            ' Pass is cast to the ProcedureId enum for it.
                            Call UpdateTrialDisable(items(i), CType(Pass, PASS_15.Enums.ProcedureId))
                        ' D(0) uses CInt directly, unlike the ParseNumber route used for Type and
                        ' Height. CInt throws InvalidCastException for empty or non-numeric text,
                        ' so Term(9) must be a number for types 2 and 25.
                        Case 2
                            .Nd = 0
                            .NumControls = 1
                            .ControlType(1) = 3
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            .Height = CInt(NumericConverter.ParseNumber(Term(6)))
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .LblCaption = Term(10)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            .D(0) = CInt(Term(9))
                            If SpaceIdx > 10 Then Call ParameterParser.StoreReps(Term(11), i, items)
                        ' Reads the same fields as type 2; only control code 16 differs.
                        Case 25
                            .Nd = 0
                            .NumControls = 1
                            .ControlType(1) = 16
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            .Height = CInt(NumericConverter.ParseNumber(Term(6)))
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .LblCaption = Term(10)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            .D(0) = CInt(Term(9))
                            If SpaceIdx > 10 Then Call ParameterParser.StoreReps(Term(11), i, items)
                        ' Types 3 and 33 read identical fields and differ only in ControlType(1):
                        ' 8 for type 33, 4 for type 3.
                        Case 3, 33
                            If .Type = 33 Then
                                .NumControls = 1
                                .ControlType(1) = 8
                            Else
                                .NumControls = 1
                                .ControlType(1) = 4
                            End If
                            .Nd = 0
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            .Height = CInt(NumericConverter.ParseNumber(Term(6)))
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            .D(0) = ReplaceSeparator(Term(9))
                            .LblCaption = Trim(Term(10))
                            If SpaceIdx > 10 Then Call ParameterParser.StoreReps(Term(11), i, items)
                        ' Same field layout as types 1 and 40, plus a check of the caption for the
                        ' invisible-allowed marker.
                        Case 4, 41
                            .NumControls = 1
                            .ControlType(1) = 1
                            .Nd = 0
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            .ComboList = CInt(NumericConverter.ParseNumber(Term(10)))
                            .D(0) = ReplaceSeparator(Term(9))
                            .LblCaption = Trim(Term(11))
                            ' InStr finds the marker anywhere in the caption, but Remove then
                            ' drops the last eight characters whatever they are. A caption shorter
                            ' than eight characters would make Remove throw
                            ' ArgumentOutOfRangeException.
                            If InStr(.LblCaption, StringTable.Lookup(320079)) Then 'invisible allowed
                                .InvisibleAllowed = 1
                                Pos = .LblCaption.Length
                                .LblCaption = .LblCaption.Remove(Pos - 8, 8)
                            Else
                                .InvisibleAllowed = 0
                            End If
                            If SpaceIdx > 11 Then Call ParameterParser.StoreReps(Term(12), i, items)
                            If SpaceIdx > 12 Then
                                Call ParameterParser.StoreTaggedReps(Term(13), items(i))
                            End If
                            Call UpdateTrialDisable(items(i), CType(Pass, PASS_15.Enums.ProcedureId))
                        ' Same fields and marker handling as types 4 and 41, but with two control
                        ' codes, 19 and 18.
                        Case 80
                            .NumControls = 2
                            .ControlType(1) = 19
                            .ControlType(2) = 18
                            .Nd = 0
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            .ComboList = CInt(NumericConverter.ParseNumber(Term(10)))
                            .D(0) = ReplaceSeparator(Term(9))
                            .LblCaption = Trim(Term(11))
                            If InStr(.LblCaption, StringTable.Lookup(320079)) Then 'invisible allowed
                                .InvisibleAllowed = 1
                                Pos = .LblCaption.Length
                                .LblCaption = .LblCaption.Remove(Pos - 8, 8)
                            Else
                                .InvisibleAllowed = 0
                            End If
                            If SpaceIdx > 11 Then Call ParameterParser.StoreReps(Term(12), i, items)
                            If SpaceIdx > 12 Then
                                Call ParameterParser.StoreTaggedReps(Term(13), items(i))
                            End If
                            Call UpdateTrialDisable(items(i), CType(Pass, PASS_15.Enums.ProcedureId))
                        ' Like type 80, but Term(11) is a compound field split into a base letter,
                        ' a number and the caption. UpdateTrialDisable is not called for this
                        ' type.
                        Case 83
                            .NumControls = 2
                            .ControlType(1) = 19
                            .ControlType(2) = 18
                            .Nd = 0
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            .ComboList = CInt(NumericConverter.ParseNumber(Term(10)))
                            .D(0) = ReplaceSeparator(Term(9))
                            'LblCaption is read out just below
                            Dim TermKM(0) As String
                            ' KMtype uses CInt, so the second part must be numeric. The caption is
                            ' trimmed only after splitting, so the invisible-allowed check sees
                            ' the caption part alone.
                            KMCount = ColumnParser.SplitFields(Term(11), StringTable.Lookup(297705), TermKM)
                            .KMBaseLetter = TermKM(1)
                            .KMtype = CInt(TermKM(2))
                            .LblCaption = Trim(TermKM(3))
                            If InStr(.LblCaption, StringTable.Lookup(320079)) Then 'invisible allowed
                                .InvisibleAllowed = 1
                                Pos = .LblCaption.Length
                                .LblCaption = .LblCaption.Remove(Pos - 8, 8)
                            Else
                                .InvisibleAllowed = 0
                            End If
                            If SpaceIdx > 11 Then Call ParameterParser.StoreReps(Term(12), i, items)
                            If SpaceIdx > 12 Then
                                Call ParameterParser.StoreTaggedReps(Term(13), items(i))
                            End If
                        ' Type 45 picks its caption from one of two fields. Both sit after a
                        ' marker field in Term(11), so the optional fields start at Term(14)
                        ' rather than Term(12).
                        Case 45
                            .NumControls = 2
                            .ControlType(1) = 19
                            .ControlType(2) = 18
                            .Nd = 0
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            .ComboList = CInt(NumericConverter.ParseNumber(Term(10)))
                            .D(0) = ReplaceSeparator(Term(9))
                            ' If Term(11) does not equal the marker, LblCaption is not assigned
                            ' and stays Nothing as created by ReDim items. The caption step below
                            ' then leaves LblCaptionOut as Nothing too.
                            If Term(11) = StringTable.Lookup(320096) Then
                                ' KeepTaxClusters = 0 selects Term(12); any other value selects
                                ' Term(13).
                                If SharedState.KeepTaxClusters = 0 Then
                                    .LblCaption = Trim(Term(12))
                                Else
                                    .LblCaption = Trim(Term(13))
                                End If
                            End If
                            If SpaceIdx > 13 Then Call ParameterParser.StoreReps(Term(14), i, items)
                            If SpaceIdx > 14 Then
                                Call ParameterParser.StoreTaggedReps(Term(15), items(i))
                            End If
                        ' Type 13 sets three control codes (5, 14, 15); types 5, 31 and 49 set two
                        ' (5, 14). The caption uses the same leading-marker rule as types 0 and
                        ' 30, but the width pair always fills LblWidth and Width here.
                        Case 5, 13, 31, 49
                            If .Type = 13 Then
                                .NumControls = 3
                                .ControlType(1) = 5
                                .ControlType(2) = 14
                                .ControlType(3) = 15
                            Else
                                .NumControls = 2
                                .ControlType(1) = 5
                                .ControlType(2) = 14
                            End If
                            ' Type 5 gets one D slot and the other three get six (0 to 5). Only
                            ' type 13 fills D(1) to D(5), so for types 31 and 49 those slots stay
                            ' at their defaults.
                            If .Type = 5 Then
                                .Nd = 0
                            Else
                                .Nd = 5
                            End If
                            ReDim .V(.Nd), .D(.Nd)
                            Term2A = Trim(Term(10))
                            If Left(Term2A, 1) = StringTable.Lookup(297702) Then
                                .LblFlag = 1
                                .LblCaption = Right(Term2A, Len(Term2A) - 1)
                            Else
                                .LblFlag = 0
                                .LblCaption = Term2A
                            End If
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            .Height = CInt(NumericConverter.ParseNumber(Term(6)))
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            .D(0) = ReplaceSeparator(Term(9))
                            ' Because type 13 takes Term(11) to Term(15) for D(1) to D(5), its
                            ' optional field moves to Term(16), checked with SpaceIdx > 15.
                            If .Type = 13 Then
                                .D(1) = Term(11)
                                .D(2) = ReplaceSeparator(Term(12))
                                .D(3) = Term(13)
                                .D(4) = Term(14)
                                .D(5) = Term(15)
                                If SpaceIdx > 15 Then Call ParameterParser.StoreReps(Term(16), i, items)
                            Else
                                If SpaceIdx > 10 Then Call ParameterParser.StoreReps(Term(11), i, items)
                            End If
                        ' Tag is set before the check. Top, the edge pair, the width pair and the
                        ' caption are read only when Term(10) is not blank after trimming, so for
                        ' a blank heading they stay at their defaults.
                        Case 6, 72
                            .NumControls = 1
                            .ControlType(1) = 6
                            .Nd = 0
                            .Tag = Term(8)
                            ReDim .V(.Nd), .D(.Nd)
                            'must be associated with a column heading
                            If Len(Trim(Term(10))) > 0 Then
                                .Top = Term(4)
                                Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                                Call ParseRangePair(Term(7), .LblWidth, .Width)
                                .LblCaption = Term(10)
                            End If
                        ' Same rule as types 6 and 72 with control code 17, but Tag comes from
                        ' Term(6) rather than Term(8). TabIndex and Height are not read.
                        Case 73
                            .NumControls = 1
                            .ControlType(1) = 17
                            .Nd = 0
                            .Tag = Term(6)
                            ReDim .V(.Nd), .D(.Nd)
                            'must be associated with a column heading
                            If Len(Trim(Term(10))) > 0 Then
                                .Top = Term(4)
                                Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                                Call ParseRangePair(Term(7), .LblWidth, .Width)
                                .LblCaption = Term(10)
                            End If
                        ' The spin limits come from Term(11) to Term(13) in the order minimum,
                        ' maximum, increment, each through CInt, so all three must be numeric.
                        Case 7
                            .NumControls = 1
                            .ControlType(1) = 7
                            .Nd = 0
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            .SpinMin = CInt(Term(11))
                            .SpinMax = CInt(Term(12))
                            .SpinInc = CInt(Term(13))
                            .D(0) = ReplaceSeparator(Term(9))
                            ' Assigned after ParseRangePair, so Term(14) replaces the first value
                            ' taken from the width pair.
                            .LblWidth = CInt(Term(14))
                            .LblCaption = Trim(Term(10))
                            If SpaceIdx > 14 Then Call ParameterParser.StoreReps(Term(15), i, items)
                        ' Five types share this branch with identical fields: two control codes (4
                        ' and 14), Term(10) as the trimmed caption, and the optional field at
                        ' Term(11).
                        Case 8, 9, 10, 11, 12
                            .NumControls = 2
                            .ControlType(1) = 4
                            .ControlType(2) = 14
                            .Nd = 0
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            .Height = CInt(NumericConverter.ParseNumber(Term(6)))
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            .D(0) = ReplaceSeparator(Term(9))
                            'there is always a text description to go with these checkboxes
                            .LblCaption = Trim(Term(10))
                            If SpaceIdx > 10 Then Call ParameterParser.StoreReps(Term(11), i, items)
                        ' Type 35 sets one control code; type 23 sets codes in slots 1 and 2 with
                        ' NumControls 1; types 14 and 21 set three codes (10, 11, 3) with
                        ' NumControls 3.
                        Case 14, 21, 23, 35
                            If .Type = 35 Then
                                .NumControls = 1
                                .ControlType(1) = 10
                            ElseIf .Type = 23 Then
                                .NumControls = 1
                                .ControlType(1) = 10
                                .ControlType(2) = 11
                            Else
                                .NumControls = 3
                                .ControlType(1) = 10
                                .ControlType(2) = 11
                                .ControlType(3) = 3
                            End If
                            ' All four types get Nd 3, so D(0) to D(3) come from Term(9),
                            ' Term(11), Term(12) and Term(13), with the caption in Term(10)
                            ' between them. The optional field is Term(14).
                            .Nd = 3
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            .Height = Term(6)
                            .Width = Term(7)
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .LblCaption = Term(10)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            .D(0) = ReplaceSeparator(Term(9))
                            .D(1) = ReplaceSeparator(Term(11))
                            .D(2) = Term(12)
                            .D(3) = Term(13)
                            Num += 1
                            If SpaceIdx > 13 Then Call ParameterParser.StoreReps(Term(14), i, items)
                        ' Six D slots: D(0) from Term(9), the trimmed caption from Term(10), then
                        ' D(1) to D(5) from Term(11) to Term(15), with D(2) passed through
                        ' ReplaceSeparator.
                        Case 15
                            .NumControls = 2
                            .ControlType(1) = 4
                            .ControlType(2) = 15
                            .Nd = 5
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            .Height = CInt(NumericConverter.ParseNumber(Term(6)))
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            .D(0) = ReplaceSeparator(Term(9))
                            .LblCaption = Trim(Term(10))
                            .D(1) = Term(11)
                            .D(2) = ReplaceSeparator(Term(12))
                            .D(3) = Term(13)
                            .D(4) = Term(14)
                            .D(5) = Term(15)
                            If SpaceIdx > 15 Then Call ParameterParser.StoreReps(Term(16), i, items)
                        ' Unlike most types, TabIndex goes through ParseNumber here. D(1) and D(3)
                        ' are passed through ReplaceSeparator as well as D(0).
                        Case 16
                            .NumControls = 2
                            .ControlType(1) = 10
                            .ControlType(2) = 11
                            .Nd = 5
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            .Height = Term(6)
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .LblCaption = Term(10)
                            .Tag = Term(8)
                            .TabIndex = CInt(NumericConverter.ParseNumber(Term(1)))
                            .D(0) = ReplaceSeparator(Term(9))
                            .D(1) = ReplaceSeparator(Term(11))
                            .D(2) = Term(12)
                            .D(3) = ReplaceSeparator(Term(13))
                            .D(4) = Term(14)
                            .D(5) = Term(15)
                            Num += 1
                            If SpaceIdx > 15 Then Call ParameterParser.StoreReps(Term(16), i, items)
                        ' Nd 7 gives eight D slots. D(0) comes from Term(9) and D(1) to D(7) from
                        ' Term(11) to Term(17), so the optional field moves to Term(18).
                        Case 17
                            .NumControls = 2
                            .ControlType(1) = 9
                            .ControlType(2) = 15
                            .Nd = 7
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            .Height = CInt(NumericConverter.ParseNumber(Term(6)))
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            .D(0) = ReplaceSeparator(Term(9))
                            .LblCaption = Trim(Term(10))
                            .D(1) = Term(11)
                            .D(2) = ReplaceSeparator(Term(12))
                            .D(3) = Term(13)
                            .D(4) = Term(14)    'scale 1 value
                            .D(5) = Term(15)    'scale 2 value
                            .D(6) = Term(16)
                            .D(7) = Term(17)
                            If SpaceIdx > 17 Then Call ParameterParser.StoreReps(Term(18), i, items)
                        ' Nd 2: D(1) and D(2) come from Term(11) and Term(12) unchanged, and the
                        ' optional field is Term(13).
                        Case 18
                            .NumControls = 2
                            .ControlType(1) = 10
                            .ControlType(2) = 11
                            .Nd = 2
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            .Height = CInt(NumericConverter.ParseNumber(Term(6)))
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .LblCaption = Term(10)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            .D(0) = ReplaceSeparator(Term(9))
                            .D(1) = Term(11)
                            .D(2) = Term(12)
                            Num += 1
                            If SpaceIdx > 12 Then Call ParameterParser.StoreReps(Term(13), i, items)
                        ' Nd 4: D(1) to D(4) come from Term(11) to Term(14), and the optional
                        ' field is Term(15).
                        Case 19
                            .NumControls = 2
                            .ControlType(1) = 10
                            .ControlType(2) = 11
                            .Nd = 4
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            .Height = CInt(NumericConverter.ParseNumber(Term(6)))
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .LblCaption = Term(10)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            .D(0) = ReplaceSeparator(Term(9))
                            .D(1) = Term(11)
                            .D(2) = Term(12)
                            .D(3) = Term(13)
                            .D(4) = Term(14)
                            Num += 1
                            If SpaceIdx > 14 Then Call ParameterParser.StoreReps(Term(15), i, items)
                        ' Type 20 sets control codes 10 and 11; type 34 sets only 10. Both read
                        ' the same fields.
                        Case 20, 34
                            If .Type = 20 Then
                                .NumControls = 2
                                .ControlType(1) = 10
                                .ControlType(2) = 11
                            Else
                                .NumControls = 1
                                .ControlType(1) = 10
                            End If
                            .Nd = 0
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            .Height = Term(6)
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .LblCaption = Term(10)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            .D(0) = ReplaceSeparator(Term(9))
                            Num += 1
                            If SpaceIdx > 10 Then Call ParameterParser.StoreReps(Term(11), i, items)
                        ' No controls and a short layout: Tag comes from Term(4) and D(0) from
                        ' Term(5). No geometry is read, so Top, edges and widths stay at their
                        ' defaults.
                        Case 22
                            .NumControls = 0
                            .Nd = 1
                            ReDim .V(.Nd), .D(.Nd)
                            .Tag = Term(4)
                            .TabIndex = CInt(NumericConverter.ParseNumber(Term(1)))
                            .D(0) = Term(5)
                            Num += 1
                        ' Reads the usual geometry, but D(0) is copied from Term(5), the same
                        ' field the edge pair is parsed from. D(1) is left at its default.
                        Case 24
                            .NumControls = 1
                            .ControlType(1) = 11
                            .Nd = 1
                            ReDim .V(.Nd), .D(.Nd)
                            .Tag = Term(8)
                            .TabIndex = CInt(NumericConverter.ParseNumber(Term(1)))
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            .Height = Term(6)
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .LblCaption = Term(10)
                            .D(0) = Term(5)
                            Num += 1
                        Case 48
                            'combination of BLANK and "text box"(ctrltype 11) control types (the BLANK has nd=1)
                            .NumControls = 1
                            .ControlType(1) = 11
                            .Nd = 1
                            ReDim .V(.Nd), .D(.Nd)
                            .Tag = Term(8)
                            .TabIndex = CInt(NumericConverter.ParseNumber(Term(1)))
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            .Height = Term(6)
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .LblCaption = Term(10)
                            ' D(0) is set to an empty string rather than read from a field, so
                            ' Term(9) is not used for this type.
                            .D(0) = ""
                            Num += 1
                        ' Nd 1: D(0) from Term(9) through ReplaceSeparator and D(1) from Term(11)
                        ' unchanged, then the optional field at Term(12).
                        Case 32
                            .NumControls = 2
                            .ControlType(1) = 4
                            .ControlType(2) = 14
                            .Nd = 1
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            .Height = Term(6)
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            .D(0) = ReplaceSeparator(Term(9))
                            .LblCaption = Trim(Term(10))
                            .D(1) = Term(11)
                            If SpaceIdx > 11 Then Call ParameterParser.StoreReps(Term(12), i, items)
                        ' Same blank-heading rule as types 6 and 72, but ComboList is read from
                        ' Term(9) and Tag and TabIndex are not set.
                        Case 36
                            .NumControls = 1
                            .ControlType(1) = 12
                            .Nd = 0
                            ReDim .V(.Nd), .D(.Nd)
                            If Len(Trim(Term(10))) > 0 Then 'must be associated with a column heading
                                .Top = Term(4)
                                Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                                .Height = CInt(NumericConverter.ParseNumber(Term(6)))
                                Call ParseRangePair(Term(7), .LblWidth, .Width)
                                .ComboList = CInt(NumericConverter.ParseNumber(Term(9)))
                                .LblCaption = Term(10)
                            End If
                        ' Term(10) decides whether anything is read and is also the source of
                        ' SpinMax; LblCaption is not set for this type.
                        Case 37
                            .NumControls = 1
                            .ControlType(1) = 13
                            .Nd = 0
                            ReDim .V(.Nd), .D(.Nd)
                            If Len(Trim(Term(10))) > 0 Then 'must be associated with a column heading
                                .Top = Term(4)
                                Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                                .Height = Term(6)
                                Call ParseRangePair(Term(7), .LblWidth, .Width)
                                ' The order here is minimum, increment, maximum from Term(8) to
                                ' Term(10), unlike type 7. Then Term(11) becomes LblWidth, all
                                ' through CInt.
                                .SpinMin = CInt(Term(8))
                                .SpinInc = CInt(Term(9))
                                .SpinMax = CInt(Term(10))
                                .LblWidth = CInt(Term(11))
                            End If
                        Case 38 'spin up/down with added nicety of units & year (start of yr)
                            .NumControls = 3
                            .ControlType(1) = 10
                            .ControlType(2) = 11
                            .ControlType(3) = 3
                            .Nd = 1
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            .Height = Term(6)
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .LblCaption = Term(10)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            ' D(0) is copied unchanged, while D(1) from Term(11) goes through
                            ' ReplaceSeparator.
                            .D(0) = Term(9)
                            .D(1) = ReplaceSeparator(Term(11))
                            If SpaceIdx > 11 Then Call ParameterParser.StoreReps(Term(12), i, items)
                            Num += 1
                        ' The caption is read from Term(9) instead of Term(10), and Nd 21 gives 22
                        ' D slots.
                        Case 39
                            .NumControls = 2
                            .ControlType(1) = 10
                            .ControlType(2) = 11
                            .Nd = 21
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            .Height = Term(6)
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .LblCaption = Term(9)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            Num += 1
                            ' D(j) comes from Term(j + 10), so D(0) to D(21) take Term(10) to
                            ' Term(31).
                            For j = 0 To .Nd
                                .D(j) = Term(j + 10)
                            Next j
                            ' With Nd 21, this reads Term(32) only when SpaceIdx is above 31.
                            If SpaceIdx > .Nd + 10 Then Call ParameterParser.StoreReps(Term(.Nd + 10 + 1), i, items)
                        ' Type 42 reads the combo layout of types 1 and 40, plus Height from
                        ' Term(6), without the tagged-reps field or UpdateTrialDisable. Type 70
                        ' below is identical.
                        Case 42
                            .Nd = 0
                            .NumControls = 1
                            .ControlType(1) = 0
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            .Height = Term(6)
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            .ComboList = CInt(NumericConverter.ParseNumber(Term(10)))
                            .D(0) = ReplaceSeparator(Term(9))
                            .LblCaption = Trim(Term(11))
                            If SpaceIdx > 11 Then Call ParameterParser.StoreReps(Term(12), i, items)
                        Case 70 'same as 42 (combo) but used on dashboards
                            .Nd = 0
                            .NumControls = 1
                            .ControlType(1) = 0
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            .Height = Term(6)
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            .ComboList = CInt(NumericConverter.ParseNumber(Term(10)))
                            .D(0) = ReplaceSeparator(Term(9))
                            .LblCaption = Trim(Term(11))
                            If SpaceIdx > 11 Then Call ParameterParser.StoreReps(Term(12), i, items)
                        ' Three control codes (19, 18, 14) on the combo layout, with both optional
                        ' parsers but without the invisible-allowed check or UpdateTrialDisable.
                        Case 43, 44
                            .NumControls = 3
                            .ControlType(1) = 19
                            .ControlType(2) = 18
                            .ControlType(3) = 14
                            .Nd = 0
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            .ComboList = CInt(NumericConverter.ParseNumber(Term(10)))
                            .D(0) = ReplaceSeparator(Term(9))
                            .LblCaption = Trim(Term(11))
                            If SpaceIdx > 11 Then Call ParameterParser.StoreReps(Term(12), i, items)
                            If SpaceIdx > 12 Then
                                Call ParameterParser.StoreTaggedReps(Term(13), items(i))
                            End If
                        ' Two control codes (1 and 14) on the combo layout; otherwise read like
                        ' types 43 and 44.
                        Case 81, 82
                            .NumControls = 2
                            .ControlType(1) = 1
                            .ControlType(2) = 14
                            .Nd = 0
                            ReDim .V(.Nd), .D(.Nd)
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .Tag = Term(8)
                            .TabIndex = Term(1)
                            .ComboList = CInt(NumericConverter.ParseNumber(Term(10)))
                            .D(0) = ReplaceSeparator(Term(9))
                            .LblCaption = Trim(Term(11))
                            If SpaceIdx > 11 Then Call ParameterParser.StoreReps(Term(12), i, items)
                            If SpaceIdx > 12 Then
                                Call ParameterParser.StoreTaggedReps(Term(13), items(i))
                            End If
                        ' No controls, but geometry, the caption from Term(10) and D(0) from
                        ' Term(9) are read. Type 61 also needs a numeric Term(11) for PlotSubType,
                        ' because CInt throws on other text.
                        Case 46, 47, 50, 61
                            .NumControls = 0
                            .Nd = 1
                            ReDim .V(.Nd), .D(.Nd)
                            .Tag = Term(8)
                            .TabIndex = CInt(NumericConverter.ParseNumber(Term(1)))
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            .Height = Term(6)
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .LblCaption = Term(10)
                            .D(0) = Term(9)
                            Num += 1
                            If .Type = 61 Then
                                .PlotSubType = CInt(Term(11))
                            End If
                        ' Reads exactly what types 46, 47 and 50 read.
                        Case 60
                            .NumControls = 0
                            .Nd = 1
                            ReDim .V(.Nd), .D(.Nd)
                            .Tag = Term(8)
                            .TabIndex = CInt(NumericConverter.ParseNumber(Term(1)))
                            .Top = Term(4)
                            Call ParseRangePair(Term(5), .LeftEdge, .LeftEdge2)
                            .Height = Term(6)
                            Call ParseRangePair(Term(7), .LblWidth, .Width)
                            .LblCaption = Term(10)
                            .D(0) = Term(9)
                            Num += 1
                        ' A type with no branch gets only NumControls 0. V and D are not
                        ' allocated, unlike the placeholders made for short lines, so D is Nothing
                        ' for such an item.
                        Case Else
                            .NumControls = 0
                    End Select
                    ' Runs for each parsed line, whatever its branch. InStr returns 0 when
                    ' LblCaption is Nothing, so items without a caption go to the Else branch.
                    Backslash = InStr(.LblCaption, StringTable.Lookup(320103))
                    V20Paren = InStr(.LblCaption, StringTable.Lookup(320110))
                    If Backslash > 0 And V20Paren > 0 Then
                        ' Takes the text from three characters after the first marker's position
                        ' up to just before the second marker. With Backslash 5 and V20Paren 12 it
                        ' takes characters 8 to 11. If the second marker comes too early, the
                        ' negative length makes Mid throw ArgumentException.
                        .LblCaptionOut = Mid(.LblCaption, Backslash + 3, V20Paren - Backslash - 3)
                        ' Removes the whole marker-text-marker run from the visible caption and
                        ' trims the rest. Replace removes every occurrence of that exact run.
                        .LblCaption = Trim(Replace(.LblCaption, StringTable.Lookup(320103) & .LblCaptionOut & StringTable.Lookup(320110), ""))
                    Else
                        ' Without both markers, the output caption is a copy of LblCaption, which
                        ' may be Nothing.
                        .LblCaptionOut = .LblCaption
                    End If
                    ' Applied to LblCaptionOut only, so LblCaption keeps the original characters.
                    ' Replace returns Nothing when LblCaptionOut is Nothing.
                    .LblCaptionOut = Replace(.LblCaptionOut, StringTable.Lookup(34852), StringTable.Lookup(34857))
                End With
            Else
                ' Placeholder for a short line: Type and Page -1, and one slot each for V and D,
                ' so D(0) exists. Controls, caption and geometry stay at the defaults set by ReDim
                ' items.
                With items(i)
                    .Type = -1
                    .Page = -1
                    .Nd = 0
                    ReDim .V(.Nd), .D(.Nd)
                End With
            End If
        Next i
        ' Term1 is released once every line has been copied into items.
        Erase Term1
    End Sub
End Module
