' Fills a form's summary grid of indexed labels from the report options that
' TableLayout.ResolveTableContents resolves for ProcIdNum and Records. UpdateDisplay builds
' seven-entry lists of captions for data, stats and two groups, and gives each of the title,
' label, value and note slots one list with a fixed series color. It writes these into column
' headers 162 to 166 and a grid from 167 to 196 of five rows, six labels wide, where the first
' label of each row is its row title. It then calls HideDataStats1, when there is no value slot,
' or HideDataStats2, when there is one, once for the label location and once for the title
' location. These calls blank unused rows or columns and recentre the caption label.
Option Strict Off
Option Explicit On

Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class PanelFrm

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Returns at once until IsInitialized is set; otherwise each call rewrites the panel's texts,
    ''' colors and visibility from the options resolved below.
    ''' </summary>
    Private Sub UpdateDisplay()
        If Not IsInitialized Then Return

        Dim tableOptions As ResultTypes.ReportOptions

        ' Every branch below reads tableOptions as this call leaves it; ProcIdNum is cast to
        ' ParamKind for it.
        TableLayout.ResolveTableContents(CType(ProcIdNum, Enums.ParamKind), Records, tableOptions)

        ' Each content kind keeps one color wherever it appears: data purple, stats green, group 1
        ' blue, group 2 dark orange. A NotSet slot uses black.
        Dim dataColor As System.Drawing.Color
        Dim group1Color As System.Drawing.Color
        dataColor = Color.Purple
        Dim statsColor As System.Drawing.Color
        Dim group2Color As System.Drawing.Color
        statsColor = Color.Green
        group1Color = Color.Blue
        group2Color = Color.DarkOrange

        ' Labels 75 and 129 carry the data and stats colors. Checkboxes 2 and 7 take the group
        ' colors only while the value or note location is in use, and black otherwise.
        Label1(75).ForeColor = dataColor
        Label1(129).ForeColor = statsColor
        Checkbox1(2).ForeColor = If(tableOptions.ValueLocation <> Enums._ItemLoc.NotUsed, group1Color, Color.Black)
        Checkbox1(7).ForeColor = If(tableOptions.NoteLocation <> Enums._ItemLoc.NotUsed, group2Color, Color.Black)

        Dim labelColor As System.Drawing.Color
        Dim labelItems() As String
        Dim labelCaption As String
        Dim dataItems() As String
        Dim dataCaption As String
        Dim group1Items() As String
        Dim group1Caption As String
        Dim group2Items() As String
        Dim group2Caption As String
        Dim emptyItems() As String
        Dim unusedCaption As String
        Dim emptyCaption As String
        Dim titleColor As System.Drawing.Color
        Dim titleItems() As String
        Dim titleCaption As String
        Dim statsItems() As String
        Dim statsCaption As String
        Dim valueColor As System.Drawing.Color
        Dim valueItems() As String
        Dim valueCaption As String
        Dim noteColor As System.Drawing.Color
        Dim noteItems() As String
        Dim noteCaption As String

        ' Alignment 0 shows and fills the grid; any other value hides it and shows header texts in
        ' the Else branch.
        If tableOptions.Alignment = 0 Then
            Label1(117).Visible = True
            For X = 150 To 154
                Label1(X).Visible = True
            Next
            For X = 161 To 196
                Label1(X).Visible = True
            Next

            statsCaption = StringTable2.GetText(402948)
            ' With Indent 1 the stats list holds one unnumbered entry and six blanks. Otherwise it
            ' holds numbered entries for 1 up to Indent, capped at seven. For Indent 3, entries 0
            ' to 2 end in 1, 2 and 3 and entries 3 to 6 stay Nothing; Indent 0 or less leaves all
            ' seven Nothing.
            If tableOptions.Indent = 1 Then
                statsItems = {StringTable2.GetText(402967), "", "", "", "", "", ""}
            Else
                ReDim statsItems(6)
                For X = 1 To MathHelper.Min(tableOptions.Indent, 7)
                    statsItems(X - 1) = StringTable2.GetText(402990) & X
                Next
            End If

            dataCaption = StringTable2.GetText(403011)

            ' Same rule as the stats list, driven by RowSpacing instead of Indent.
            If tableOptions.RowSpacing = 1 Then
                dataItems = {StringTable2.GetText(403028), "", "", "", "", "", ""}
            Else
                ReDim dataItems(6)
                For X = 1 To MathHelper.Min(tableOptions.RowSpacing, 7)
                    dataItems(X - 1) = StringTable2.GetText(403059) & X
                Next
            End If

            group1Caption = StringTable2.GetText(403078)

            ' Both group lists are fixed at seven entries, whatever the counts.
            group1Items = {StringTable2.GetText(118774), StringTable2.GetText(118789), StringTable2.GetText(118804), StringTable2.GetText(118819),
                     StringTable2.GetText(403111), StringTable2.GetText(403126), StringTable2.GetText(403141)}

            group2Caption = StringTable2.GetText(403156)

            group2Items = {StringTable2.GetText(403189), StringTable2.GetText(403204), StringTable2.GetText(403219), StringTable2.GetText(403234),
                     StringTable2.GetText(403249), StringTable2.GetText(403264), StringTable2.GetText(403279)}

            unusedCaption = StringTable2.GetText(403294)

            emptyCaption = ""

            ' Seven blanks, so a NotSet slot can be indexed like any other list.
            emptyItems = {"", "", "", "", "", "", ""}

            ' The title, label and value selections map each content kind to its caption, list and
            ' color; only the note selection below has a DataAndStats case.
            Select Case tableOptions.TitleContents
                Case Enums._TableContents.Data
                    titleCaption = dataCaption
                    titleItems = dataItems
                    titleColor = dataColor
                Case Enums._TableContents.Stats
                    titleCaption = statsCaption
                    titleItems = statsItems
                    titleColor = statsColor
                Case Enums._TableContents.Group1
                    titleCaption = group1Caption
                    titleItems = group1Items
                    titleColor = group1Color
                Case Enums._TableContents.Group2
                    titleCaption = group2Caption
                    titleItems = group2Items
                    titleColor = group2Color
                Case Enums._TableContents.NotSet
                    titleCaption = emptyCaption
                    titleItems = emptyItems
                    titleColor = Color.Black
            End Select
            Select Case tableOptions.LabelContents
                Case Enums._TableContents.Data
                    labelCaption = dataCaption
                    labelItems = dataItems
                    labelColor = dataColor
                Case Enums._TableContents.Stats
                    labelCaption = statsCaption
                    labelItems = statsItems
                    labelColor = statsColor
                Case Enums._TableContents.Group1
                    labelCaption = group1Caption
                    labelItems = group1Items
                    labelColor = group1Color
                Case Enums._TableContents.Group2
                    labelCaption = group2Caption
                    labelItems = group2Items
                    labelColor = group2Color
                Case Enums._TableContents.NotSet
                    labelCaption = emptyCaption
                    labelItems = emptyItems
                    labelColor = Color.Black
            End Select
            ' The value slot reuses the data caption text but has its own captions for the two
            ' groups instead of group1Caption and group2Caption.
            Select Case tableOptions.ValueContents
                Case Enums._TableContents.Data
                    valueCaption = StringTable2.GetText(403011)
                    valueItems = dataItems
                    valueColor = dataColor
                Case Enums._TableContents.Stats
                    valueCaption = statsCaption
                    valueItems = statsItems
                    valueColor = statsColor
                Case Enums._TableContents.Group1
                    valueCaption = StringTable2.GetText(403321)
                    valueItems = group1Items
                    valueColor = group1Color
                Case Enums._TableContents.Group2
                    valueCaption = StringTable2.GetText(403344)
                    valueItems = group2Items
                    valueColor = group2Color
                Case Enums._TableContents.NotSet
                    valueCaption = emptyCaption
                    valueItems = emptyItems
                    valueColor = Color.Black
            End Select
            Select Case tableOptions.NoteContents
                Case Enums._TableContents.DataAndStats
                    ' The caption depends on which counts are single. Both at 1 gives none,
                    ' RowSpacing 1 alone reuses the stats caption text, and Indent 1 alone or
                    ' neither each use another text.
                    If tableOptions.RowSpacing = 1 And tableOptions.Indent = 1 Then
                        noteCaption = ""
                    ElseIf tableOptions.RowSpacing = 1 Then
                        noteCaption = StringTable2.GetText(402948)
                    ElseIf tableOptions.Indent = 1 Then
                        noteCaption = StringTable2.GetText(403367)
                    Else
                        noteCaption = StringTable2.GetText(403394)
                    End If
                    noteItems = statsItems
                    noteColor = dataColor
                    ' Whichever of title or label is NotSet later shows noteItems(0) in its first
                    ' slot, so its color is switched here to match that entry's series. The title
                    ' is checked first.
                    If tableOptions.TitleContents = Enums._TableContents.NotSet Then
                        titleColor = statsColor
                    ElseIf tableOptions.LabelContents = Enums._TableContents.NotSet Then
                        labelColor = statsColor
                    End If
                Case Enums._TableContents.Data
                    ' A single data entry leaves the note caption empty; otherwise it carries the
                    ' single-entry data text.
                    If tableOptions.RowSpacing = 1 Then
                        noteCaption = ""
                    Else
                        noteCaption = StringTable2.GetText(403028)
                    End If
                    noteItems = dataItems
                    noteColor = dataColor
                    If tableOptions.TitleContents = Enums._TableContents.NotSet Then
                        titleColor = dataColor
                    ElseIf tableOptions.LabelContents = Enums._TableContents.NotSet Then
                        labelColor = dataColor
                    End If
                Case Enums._TableContents.Stats
                    ' A single stats entry leaves the note caption empty; otherwise it carries the
                    ' single-entry stats text.
                    If tableOptions.Indent = 1 Then
                        noteCaption = ""
                    Else
                        noteCaption = StringTable2.GetText(402967)
                    End If
                    noteItems = statsItems
                    noteColor = statsColor
                    If tableOptions.TitleContents = Enums._TableContents.NotSet Then
                        titleColor = statsColor
                    ElseIf tableOptions.LabelContents = Enums._TableContents.NotSet Then
                        labelColor = statsColor
                    End If
                Case Enums._TableContents.Group1
                    noteCaption = group1Caption
                    noteItems = group1Items
                    noteColor = group1Color
                Case Enums._TableContents.Group2
                    noteCaption = group2Caption
                    noteItems = group2Items
                    noteColor = group2Color
                Case Enums._TableContents.NotSet
                    ' emptyItems keeps noteItems(0) blank for the slot filling near the end.
                    noteCaption = unusedCaption
                    noteItems = emptyItems
                    noteColor = Color.Black
            End Select
            Dim noteParts() As String

            ' A NotSet note keeps unusedCaption as its text. Other notes become a prefix, the first item of
            ' the note list, and noteCaption wrapped when not empty.
            If tableOptions.NoteContents <> Enums._TableContents.NotSet Then
                If tableOptions.NoteContents = Enums._TableContents.DataAndStats Then
                    ' The note is built from five parts: a prefix only when either count is 1, the
                    ' first stats entry, a separator, the first data entry, and noteCaption
                    ' wrapped in two texts when it is not empty.
                    noteParts = {If(tableOptions.RowSpacing = 1 Or tableOptions.Indent = 1, StringTable2.GetText(403473), ""),
                            statsItems(0), StringTable2.GetText(268544), dataItems(0),
                            If(noteCaption <> "", StringTable2.GetText(403508) & noteCaption & StringTable2.GetText(36886), "")}
                    noteCaption = String.Concat(noteParts)
                Else
                    ' Worked case: a Data note with RowSpacing 1 has an empty noteCaption, so the
                    ' text is just the prefix plus the single data entry.
                    noteCaption = StringTable2.GetText(403473) & noteItems(0) & If(noteCaption <> "", StringTable2.GetText(403565) & noteCaption & StringTable2.GetText(36886), "")
                End If
            End If
            ' Any exception while filling writes one fixed text into labels 150 to 154; grid
            ' labels already written keep their new text.
            Try
                Label1(147).Text = ""
                Label1(148).Text = ""
                Label1(115).ForeColor = Color.Black
                Label1(150).Text = noteCaption
                Label1(150).ForeColor = noteColor
                Label1(151).Text = ""
                Label1(154).Text = titleCaption
                Label1(154).ForeColor = titleColor

                ' Font style is compared as a bit mask, so the font is replaced only when
                ' underline or bold is missing. The new Font takes exactly Underline Or Bold as
                ' its style, dropping any other style bits, and 153 and 154 then share that
                ' instance.
                If (Label1(152).Font.Style And (System.Drawing.FontStyle.Underline Or System.Drawing.FontStyle.Bold)) <> (System.Drawing.FontStyle.Underline Or System.Drawing.FontStyle.Bold) Then
                    Label1(152).Font = New System.Drawing.Font(Label1(152).Font, System.Drawing.FontStyle.Underline Or System.Drawing.FontStyle.Bold)
                End If
                Label1(153).Font = Label1(152).Font
                Label1(154).Font = Label1(152).Font

                ' Every grid cell first gets the same placeholder text in label 196's color, so
                ' any cell the steps below leave alone still shows it.
                For X = 168 To 196
                    Label1(X).Text = StringTable2.GetText(403622)
                    Label1(X).ForeColor = Label1(196).ForeColor
                Next
                ' Without a value slot, the label caption goes on 152 and the label list fills all
                ' five headers 162 to 166. With one, the caption goes on 153 and header 162
                ' becomes the value column.
                If tableOptions.ValueContents = Enums._TableContents.NotSet Then
                    Label1(152).Visible = False
                    Label1(152).Text = labelCaption
                    Label1(152).ForeColor = labelColor
                    Label1(153).Text = ""
                    Select Case tableOptions.LabelContents
                        Case Enums._TableContents.Group1, Enums._TableContents.Group2
                            ' Group captions sit a quarter of their width left of header 164;
                            ' HideDataStats1 moves 152 again when the label location is Column.
                            Label1(152).Left = (Label1(164).Left - Label1(152).Width / 4)
                        Case Else
                            Label1(152).Left = Label1(164).Left
                    End Select
                    Dim itemIndex As Integer = 0
                    ' Headers 162 to 166 take label entries 0 to 4 and row titles 167, 173, 179,
                    ' 185 and 191 take title entries 0 to 4, so entries 5 and 6 are not shown.
                    For Y = 162 To 166
                        Label1(Y).Text = labelItems(itemIndex)
                        Label1(Y).ForeColor = labelColor
                        itemIndex = itemIndex + 1
                    Next
                    itemIndex = 0
                    For X = 167 To 191 Step 6
                        Label1(X).Text = titleItems(itemIndex)
                        Label1(X).ForeColor = titleColor
                        itemIndex = itemIndex + 1
                    Next

                    ' Label location is paired with RowSpacing and title location with Indent; 152
                    ' stays hidden through both calls.
                    HideDataStats1(tableOptions.LabelLocation, tableOptions.RowSpacing)
                    HideDataStats1(tableOptions.TitleLocation, tableOptions.Indent)

                    Label1(152).Visible = True
                Else
                    Label1(153).Visible = False
                    Label1(152).Text = ""
                    Label1(153).Text = labelCaption
                    Label1(153).ForeColor = labelColor
                    Select Case tableOptions.LabelContents
                        Case Enums._TableContents.Group1, Enums._TableContents.Group2
                            ' Stats captions move half a column pitch right of header 164, the
                            ' pitch being the gap between headers 162 and 163.
                            Label1(153).Left = Label1(164).Left + Label1(153).Width / 5
                        Case Enums._TableContents.Stats
                            Label1(153).Left = Label1(164).Left + (Label1(163).Left - Label1(162).Left) / 2
                        Case Else
                            Label1(153).Left = Label1(164).Left
                    End Select
                    Dim itemIndex As Integer = 0

                    Label1(162).Text = valueCaption
                    Label1(162).ForeColor = valueColor
                    ' Label entries 0 to 3 fill headers 163 to 166 beside the value header at 162.
                    For X = 163 To 166
                        Label1(X).Text = labelItems(itemIndex)
                        Label1(X).ForeColor = labelColor
                        itemIndex = itemIndex + 1
                    Next
                    itemIndex = 0
                    For X = 167 To 191 Step 6
                        ' Only rows 167 and 185 get title entries 0 and 1; rows 173, 179 and 191
                        ' lose their titles, so each title spans two value rows.
                        If X = 167 Or X = 185 Then
                            Label1(X).Text = titleItems(itemIndex)
                            Label1(X).ForeColor = titleColor
                            itemIndex = itemIndex + 1
                        Else
                            Label1(X).Text = ""
                        End If
                    Next
                    itemIndex = 0
                    ' Fills column 168 down the five rows as item 0, item 1, blank, item 0, item
                    ' 1. itemIndex resets after two, so each title entry in 167 and 185 gets both value
                    ' items beside it.
                    For X = 168 To 192 Step 6
                        If itemIndex = 2 Then

                            Label1(X).Text = ""
                            itemIndex = 0
                        Else

                            Label1(X).Text = valueItems(itemIndex)
                            Label1(X).ForeColor = valueColor
                            itemIndex = itemIndex + 1
                        End If
                    Next
                    ' Cells 181 to 184 of row 179 are cleared; with 180 already blank, that row
                    ' separates the two title groups.
                    For X = 181 To 184
                        Label1(X).Text = ""
                    Next

                    HideDataStats2(tableOptions.LabelLocation, tableOptions.RowSpacing)
                    HideDataStats2(tableOptions.TitleLocation, tableOptions.Indent)

                    Label1(153).Visible = True
                End If
                ' When the label slot is NotSet, its first header shows noteItems(0) in labelColor
                ' and columns 170 to 172 are cleared in all five rows. In the value case header
                ' 163 takes that entry, and an empty or Nothing entry falls back to a fixed text.
                If tableOptions.LabelContents = Enums._TableContents.NotSet Then

                    If tableOptions.ValueContents = Enums._TableContents.NotSet Then
                        Label1(162).Text = noteItems(0)
                        Label1(162).ForeColor = labelColor

                        ' Column 169 is cleared only without a value slot; with one, it stays
                        ' under header 163 and its note entry.
                        For X = 0 To 4
                            Label1(169 + 6 * X).Text = ""
                        Next
                    Else
                        Label1(163).Text = If(noteItems(0) <> "", noteItems(0), StringTable2.GetText(318728))
                        Label1(163).ForeColor = labelColor
                    End If

                    For X = 170 To 172
                        For Y = 0 To 4
                            Label1(X + 6 * Y).Text = ""
                        Next
                    Next
                Else
                    ' With a label but no title, row 167 shows noteItems(0) as its title and
                    ' everything from 173 through 196 is blanked, leaving one row.
                    If tableOptions.TitleContents = Enums._TableContents.NotSet Then
                        Label1(154).Text = ""
                        Label1(167).Text = noteItems(0)
                        Label1(167).ForeColor = titleColor
                        For w = 173 To 191 Step 6

                            For V = 0 To 5
                                Label1(w + V).Text = ""
                            Next

                        Next
                    End If

                End If
            Catch ex As Exception
                ' Labels 150 to 154 all get the same fixed text, whatever step failed.
                For Y = 150 To 154
                    Label1(Y).Text = StringTable2.GetText(267634)
                Next

            End Try

        Else
            For X = 150 To 154
                Label1(X).Visible = False
            Next
            For X = 161 To 196
                Label1(X).Visible = False
            Next
            ' Headers(2) is added after a separator text only when Alignment is 2 or more, and
            ' label 115 turns red in this mode.
            Label1(147).Text = tableOptions.Headers(1)
            Label1(148).Text = If(tableOptions.Alignment >= 2, StringTable2.GetText(403633) & tableOptions.Headers(2), "")
            Label1(115).ForeColor = Color.Red
            Label1(117).Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Trims the grid built without a value slot to NumItems entries along the given location;
    ''' locations other than Row and Column change nothing.
    ''' </summary>
    Sub HideDataStats1(ByVal Location As Enums._ItemLoc, ByVal NumItems As Integer)
        If Location = Enums._ItemLoc.Row Then
            ' Row clears whole rows, titles included, from row NumItems onward. NumItems 2 starts
            ' at 179 and clears rows 179, 185 and 191; 5 or more clears nothing.
            For Y = 167 + 6 * NumItems To 196
                Label1(Y).Text = ""
            Next
        ElseIf Location = Enums._ItemLoc.Column Then
            ' Column clears columns 168+NumItems to 172 in all five rows. NumItems 3 keeps 168 to
            ' 170 and clears 171 and 172; 0 or less clears every column.
            For X = 168 + NumItems To 172
                For V = 1 To 5
                    Label1(X + 6 * (V - 1)).Text = ""
                Next
            Next
            ' Centres 152 over the first NumItems headers. For NumItems 3 the offset is (3-1)
            ' times half a pitch, one pitch, and it is capped at two pitches.
            Label1(152).Left = Label1(162).Left + MathHelper.Min(NumItems - 1, 4) * (Label1(163).Left - Label1(162).Left) / 2
        End If
    End Sub
    ''' <summary>
    ''' Trims the grid built with a value slot, where column 168 holds the value items and label
    ''' entries start at column 169.
    ''' </summary>
    Sub HideDataStats2(ByVal Location As Enums._ItemLoc, ByVal NumItems As Integer)
        ' Row with a single entry blanks every cell of the second title group, rows 185 and 191,
        ' keeping their row title labels.
        If Location = Enums._ItemLoc.Row And NumItems = 1 Then

            For X = 186 To 190
                Label1(X).Text = ""
            Next
            For X = 192 To 196
                Label1(X).Text = ""
            Next
        ElseIf Location = Enums._ItemLoc.Column Then
            ' Column keeps value column 168 and the first NumItems label columns. NumItems 2
            ' clears 171 and 172, and 153 is centred from header 163, capped at one and a half
            ' pitches.
            For X = 169 + NumItems To 172
                For V = 1 To 5
                    Label1(X + 6 * (V - 1)).Text = ""
                Next
            Next
            Label1(153).Left = Label1(163).Left + MathHelper.Min(NumItems - 1, 3) * (Label1(163).Left - Label1(162).Left) / 2
        ElseIf Location = Enums._ItemLoc.SubRow And NumItems = 1 Then
            For X = 175 To 178
                Label1(X).Text = ""
            Next
            For X = 193 To 196
                Label1(X).Text = ""
            Next
            For X = 179 To 184

                ' Each source cell is read before it is cleared. The ranges 179 to 184 and 185 to
                ' 190 do not overlap, so loop order does not matter.
                Label1(X).Text = Label1(X + 6).Text
                Label1(X).ForeColor = Label1(X + 6).ForeColor
                Label1(X + 6).Text = ""

            Next

        End If
    End Sub
End Class

End Namespace
