Option Strict Off
Option Explicit On

Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class PanelFrm

    Inherits System.Windows.Forms.Form
    Private Sub UpdateDisplay()
        ' Does nothing until IsInitialized is set.
        If Not IsInitialized Then Return

        Dim pv378 As ResultTypes.ReportOptions

        TableLayout.ResolveTableContents(CType(ProcIdNum, Enums.ParamKind), Records, pv378)

        ' Colour key used throughout: purple for data, green for stats, blue for the first group,
        ' dark orange for the second group, black for unused.
        Dim pv64 As System.Drawing.Color
        Dim pv65 As System.Drawing.Color
        pv64 = Color.Purple
        Dim pv30 As System.Drawing.Color
        Dim pv63 As System.Drawing.Color
        pv30 = Color.Green
        pv65 = Color.Blue
        pv63 = Color.DarkOrange

        Label1(75).ForeColor = pv64
        Label1(129).ForeColor = pv30
        ' Each checkbox takes its group colour only when that area is placed; NotUsed leaves it
        ' black.
        Checkbox1(2).ForeColor = If(pv378.ValueLocation <> Enums._ItemLoc.NotUsed, pv65, Color.Black)
        Checkbox1(7).ForeColor = If(pv378.NoteLocation <> Enums._ItemLoc.NotUsed, pv63, Color.Black)

        Dim pv379 As System.Drawing.Color
        Dim pv380() As String
        Dim pv380TR As String
        Dim pvDataRow() As String
        Dim pv36 As String
        Dim pv383() As String
        Dim pv382 As String
        Dim pv386() As String
        Dim pv385 As String
        Dim pv3TRTitlesNC() As String
        Dim pv38 As String
        Dim pvUL As String
        Dim pv388TR As System.Drawing.Color
        Dim pv389TR() As String
        Dim pv390TR As String
        Dim pvStatsCol() As String
        Dim pv39 As String
        Dim pv63TR As System.Drawing.Color
        Dim pvDSL() As String
        Dim pvDSC As String
        Dim pv388SC As System.Drawing.Color
        Dim pv3TR() As String
        Dim pvLabelName As String

        ' Alignment 0 shows the full grid. Any other value hides it and shows header text only, so
        ' both branches must switch the same labels.
        If pv378.Alignment = 0 Then
            Label1(117).Visible = True
            For X = 150 To 154
                Label1(X).Visible = True
            Next
            For X = 161 To 196
                Label1(X).Visible = True
            Next

            pv39 = StringTable2.GetText(402948)
            If pv378.Indent = 1 Then
                pvStatsCol = {StringTable2.GetText(402967), "", "", "", "", "", ""}
            Else
                ReDim pvStatsCol(6)
                ' Min caps the count at the seven slots. Indent = 3 gives three numbered entries
                ' and leaves four as Nothing; a count below 1 leaves all seven as Nothing.
                For X = 1 To MathHelper.Min(pv378.Indent, 7)
                    pvStatsCol(X - 1) = StringTable2.GetText(402990) & X
                Next
            End If

            pv36 = StringTable2.GetText(403011)

            If pv378.RowSpacing = 1 Then
                pvDataRow = {StringTable2.GetText(403028), "", "", "", "", "", ""}
            Else
                ReDim pvDataRow(6)
                ' Same sizing as the stats list, driven by RowSpacing.
                For X = 1 To MathHelper.Min(pv378.RowSpacing, 7)
                    pvDataRow(X - 1) = StringTable2.GetText(403059) & X
                Next
            End If

            pv382 = StringTable2.GetText(403078)

            pv383 = {StringTable2.GetText(118774), StringTable2.GetText(118789), StringTable2.GetText(118804), StringTable2.GetText(118819),
                     StringTable2.GetText(403111), StringTable2.GetText(403126), StringTable2.GetText(403141)}

            pv385 = StringTable2.GetText(403156)

            pv386 = {StringTable2.GetText(403189), StringTable2.GetText(403204), StringTable2.GetText(403219), StringTable2.GetText(403234),
                     StringTable2.GetText(403249), StringTable2.GetText(403264), StringTable2.GetText(403279)}

            pv38 = StringTable2.GetText(403294)

            pvUL = ""

            pv3TRTitlesNC = {"", "", "", "", "", "", ""}

            ' Title, label and value contents each pick a caption, a seven-entry item list and a
            ' colour from the same key.
            Select Case pv378.TitleContents
                Case Enums._TableContents.Data
                    pv390TR = pv36
                    pv389TR = pvDataRow
                    pv388TR = pv64
                Case Enums._TableContents.Stats
                    pv390TR = pv39
                    pv389TR = pvStatsCol
                    pv388TR = pv30
                Case Enums._TableContents.Group1
                    pv390TR = pv382
                    pv389TR = pv383
                    pv388TR = pv65
                Case Enums._TableContents.Group2
                    pv390TR = pv385
                    pv389TR = pv386
                    pv388TR = pv63
                Case Enums._TableContents.NotSet
                    pv390TR = pvUL
                    pv389TR = pv3TRTitlesNC
                    pv388TR = Color.Black
            End Select
            Select Case pv378.LabelContents
                Case Enums._TableContents.Data
                    pv380TR = pv36
                    pv380 = pvDataRow
                    pv379 = pv64
                Case Enums._TableContents.Stats
                    pv380TR = pv39
                    pv380 = pvStatsCol
                    pv379 = pv30
                Case Enums._TableContents.Group1
                    pv380TR = pv382
                    pv380 = pv383
                    pv379 = pv65
                Case Enums._TableContents.Group2
                    pv380TR = pv385
                    pv380 = pv386
                    pv379 = pv63
                Case Enums._TableContents.NotSet
                    pv380TR = pvUL
                    pv380 = pv3TRTitlesNC
                    pv379 = Color.Black
            End Select
            Select Case pv378.ValueContents
                Case Enums._TableContents.Data
                    pvDSC = StringTable2.GetText(403011)
                    pvDSL = pvDataRow
                    pv63TR = pv64
                Case Enums._TableContents.Stats
                    pvDSC = pv39
                    pvDSL = pvStatsCol
                    pv63TR = pv30
                Case Enums._TableContents.Group1
                    pvDSC = StringTable2.GetText(403321)
                    pvDSL = pv383
                    pv63TR = pv65
                Case Enums._TableContents.Group2
                    pvDSC = StringTable2.GetText(403344)
                    pvDSL = pv386
                    pv63TR = pv63
                Case Enums._TableContents.NotSet
                    pvDSC = pvUL
                    pvDSL = pv3TRTitlesNC
                    pv63TR = Color.Black
            End Select
            Select Case pv378.NoteContents
                Case Enums._TableContents.DataAndStats
                    If pv378.RowSpacing = 1 And pv378.Indent = 1 Then
                        pvLabelName = ""
                    ElseIf pv378.RowSpacing = 1 Then
                        pvLabelName = StringTable2.GetText(402948)
                    ElseIf pv378.Indent = 1 Then
                        pvLabelName = StringTable2.GetText(403367)
                    Else
                        pvLabelName = StringTable2.GetText(403394)
                    End If
                    pv3TR = pvStatsCol
                    pv388SC = pv64
                    ' When the note holds both data and stats, an unused title area takes the
                    ' stats colour. The label area is recoloured only when the title area is in
                    ' use.
                    If pv378.TitleContents = Enums._TableContents.NotSet Then
                        pv388TR = pv30
                    ElseIf pv378.LabelContents = Enums._TableContents.NotSet Then
                        pv379 = pv30
                    End If
                Case Enums._TableContents.Data
                    If pv378.RowSpacing = 1 Then
                        pvLabelName = ""
                    Else
                        pvLabelName = StringTable2.GetText(403028)
                    End If
                    pv3TR = pvDataRow
                    pv388SC = pv64
                    If pv378.TitleContents = Enums._TableContents.NotSet Then
                        pv388TR = pv64
                    ElseIf pv378.LabelContents = Enums._TableContents.NotSet Then
                        pv379 = pv64
                    End If
                Case Enums._TableContents.Stats
                    If pv378.Indent = 1 Then
                        pvLabelName = ""
                    Else
                        pvLabelName = StringTable2.GetText(402967)
                    End If
                    pv3TR = pvStatsCol
                    pv388SC = pv30
                    If pv378.TitleContents = Enums._TableContents.NotSet Then
                        pv388TR = pv30
                    ElseIf pv378.LabelContents = Enums._TableContents.NotSet Then
                        pv379 = pv30
                    End If
                Case Enums._TableContents.Group1
                    pvLabelName = pv382
                    pv3TR = pv383
                    pv388SC = pv65
                Case Enums._TableContents.Group2
                    pvLabelName = pv385
                    pv3TR = pv386
                    pv388SC = pv63
                Case Enums._TableContents.NotSet
                    pvLabelName = pv38
                    pv3TR = pv3TRTitlesNC
                    pv388SC = Color.Black
            End Select
            Dim pv41() As String

            ' A NotSet note keeps pv38 as its text. Other notes become a prefix, the first item of
            ' the note list, and pvLabelName wrapped when not empty.
            If pv378.NoteContents <> Enums._TableContents.NotSet Then
                If pv378.NoteContents = Enums._TableContents.DataAndStats Then
                    ' The note is built from five parts: a prefix only when either count is 1, the
                    ' first stats entry, a separator, the first data entry, and pvLabelName
                    ' wrapped in two texts when it is not empty.
                    pv41 = {If(pv378.RowSpacing = 1 Or pv378.Indent = 1, StringTable2.GetText(403473), ""),
                            pvStatsCol(0), StringTable2.GetText(268544), pvDataRow(0),
                            If(pvLabelName <> "", StringTable2.GetText(403508) & pvLabelName & StringTable2.GetText(36886), "")}
                    pvLabelName = String.Concat(pv41)
                Else
                    pvLabelName = StringTable2.GetText(403473) & pv3TR(0) & If(pvLabelName <> "", StringTable2.GetText(403565) & pvLabelName & StringTable2.GetText(36886), "")
                End If
            End If
            ' Any exception while filling the grid puts one fallback text on captions 150 to 154.
            ' Cells already written keep their new values.
            Try
                Label1(147).Text = ""
                Label1(148).Text = ""
                Label1(115).ForeColor = Color.Black
                Label1(150).Text = pvLabelName
                Label1(150).ForeColor = pv388SC
                Label1(151).Text = ""
                Label1(154).Text = pv390TR
                Label1(154).ForeColor = pv388TR

                ' 153 and 154 share the Font object built for 152, so all three are bold and
                ' underlined.
                If (Label1(152).Font.Style And (System.Drawing.FontStyle.Underline Or System.Drawing.FontStyle.Bold)) <> (System.Drawing.FontStyle.Underline Or System.Drawing.FontStyle.Bold) Then
                    Label1(152).Font = New System.Drawing.Font(Label1(152).Font, System.Drawing.FontStyle.Underline Or System.Drawing.FontStyle.Bold)
                End If
                Label1(153).Font = Label1(152).Font
                Label1(154).Font = Label1(152).Font

                For X = 168 To 196
                    Label1(X).Text = StringTable2.GetText(403622)
                    ' The colour is taken from 196, which this loop assigns to itself unchanged,
                    ' so every placeholder keeps 196's current colour.
                    Label1(X).ForeColor = Label1(196).ForeColor
                Next
                If pv378.ValueContents = Enums._TableContents.NotSet Then
                    ' Caption 152 is hidden while the grid is refilled and trimmed, then shown
                    ' again.
                    Label1(152).Visible = False
                    Label1(152).Text = pv380TR
                    Label1(152).ForeColor = pv379
                    Label1(153).Text = ""
                    Select Case pv378.LabelContents
                        Case Enums._TableContents.Group1, Enums._TableContents.Group2
                            ' Under Option Strict Off, the Double produced by / is converted back
                            ' to Integer by rounding half to even.
                            Label1(152).Left = (Label1(164).Left - Label1(152).Width / 4)
                        Case Else
                            Label1(152).Left = Label1(164).Left
                    End Select
                    Dim pv40 As Integer = 0
                    For Y = 162 To 166
                        Label1(Y).Text = pv380(pv40)
                        Label1(Y).ForeColor = pv379
                        pv40 = pv40 + 1
                    Next
                    pv40 = 0
                    For X = 167 To 191 Step 6
                        Label1(X).Text = pv389TR(pv40)
                        Label1(X).ForeColor = pv388TR
                        pv40 = pv40 + 1
                    Next

                    ' The label area is trimmed by RowSpacing and the title area by Indent. A
                    ' location other than Row or Column leaves the grid as filled.
                    HideDataStats1(pv378.LabelLocation, pv378.RowSpacing)
                    HideDataStats1(pv378.TitleLocation, pv378.Indent)

                    Label1(152).Visible = True
                Else
                    Label1(153).Visible = False
                    Label1(152).Text = ""
                    Label1(153).Text = pv380TR
                    Label1(153).ForeColor = pv379
                    Select Case pv378.LabelContents
                        Case Enums._TableContents.Group1, Enums._TableContents.Group2
                            Label1(153).Left = Label1(164).Left + Label1(153).Width / 5
                        Case Enums._TableContents.Stats
                            Label1(153).Left = Label1(164).Left + (Label1(163).Left - Label1(162).Left) / 2
                        Case Else
                            Label1(153).Left = Label1(164).Left
                    End Select
                    Dim pv40 As Integer = 0

                    Label1(162).Text = pvDSC
                    Label1(162).ForeColor = pv63TR
                    For X = 163 To 166
                        Label1(X).Text = pv380(pv40)
                        Label1(X).ForeColor = pv379
                        pv40 = pv40 + 1
                    Next
                    pv40 = 0
                    For X = 167 To 191 Step 6
                        ' Only rows 167 and 185 get a title entry (items 0 and 1). The rows
                        ' between stay blank, so each title spans a pair of value rows.
                        If X = 167 Or X = 185 Then
                            Label1(X).Text = pv389TR(pv40)
                            Label1(X).ForeColor = pv388TR
                            pv40 = pv40 + 1
                        Else
                            Label1(X).Text = ""
                        End If
                    Next
                    pv40 = 0
                    ' Fills column 168 down the five rows as item 0, item 1, blank, item 0, item
                    ' 1. pv40 resets after two, so each title entry in 167 and 185 gets both value
                    ' items beside it.
                    For X = 168 To 192 Step 6
                        If pv40 = 2 Then

                            Label1(X).Text = ""
                            pv40 = 0
                        Else

                            Label1(X).Text = pvDSL(pv40)
                            Label1(X).ForeColor = pv63TR
                            pv40 = pv40 + 1
                        End If
                    Next
                    For X = 181 To 184
                        Label1(X).Text = ""
                    Next

                    HideDataStats2(pv378.LabelLocation, pv378.RowSpacing)
                    HideDataStats2(pv378.TitleLocation, pv378.Indent)

                    Label1(153).Visible = True
                End If
                If pv378.LabelContents = Enums._TableContents.NotSet Then

                    If pv378.ValueContents = Enums._TableContents.NotSet Then
                        Label1(162).Text = pv3TR(0)
                        Label1(162).ForeColor = pv379

                        For X = 0 To 4
                            Label1(169 + 6 * X).Text = ""
                        Next
                    Else
                        ' When the first note item is empty, a fallback text is shown instead, so
                        ' this cell is never blank.
                        Label1(163).Text = If(pv3TR(0) <> "", pv3TR(0), StringTable2.GetText(318728))
                        Label1(163).ForeColor = pv379
                    End If

                    ' Clears columns 170 to 172 in all five rows when the label area is unused.
                    For X = 170 To 172
                        For Y = 0 To 4
                            Label1(X + 6 * Y).Text = ""
                        Next
                    Next
                Else
                    If pv378.TitleContents = Enums._TableContents.NotSet Then
                        Label1(154).Text = ""
                        Label1(167).Text = pv3TR(0)
                        Label1(167).ForeColor = pv388TR
                        ' With the title area unused, only the top row remains: every cell from
                        ' 173 to 196 is cleared.
                        For w = 173 To 191 Step 6

                            For V = 0 To 5
                                Label1(w + V).Text = ""
                            Next

                        Next
                    End If

                End If
            Catch ex As Exception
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
            Label1(147).Text = pv378.Headers(1)
            ' The second header appears only when Alignment is 2 or more.
            Label1(148).Text = If(pv378.Alignment >= 2, StringTable2.GetText(403633) & pv378.Headers(2), "")
            ' Label 115 turns red here and is reset to black in the grid branch.
            Label1(115).ForeColor = Color.Red
            Label1(117).Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Clears grid cells beyond NumItems for the layout without a value area.
    ''' </summary>
    Sub HideDataStats1(ByVal Location As Enums._ItemLoc, ByVal NumItems As Integer)
        If Location = Enums._ItemLoc.Row Then
            ' A row is six labels wide and starts at 167. NumItems = 2 keeps rows 167 and 173 and
            ' clears 179 through 196.
            For Y = 167 + 6 * NumItems To 196
                Label1(Y).Text = ""
            Next
        ElseIf Location = Enums._ItemLoc.Column Then
            For X = 168 + NumItems To 172
                For V = 1 To 5
                    Label1(X + 6 * (V - 1)).Text = ""
                Next
            Next
            ' Centres the caption over the used columns, moving half a column pitch per extra
            ' item: NumItems = 3 puts it one pitch right of 162. The offset is capped at 4 because
            ' there are five heading columns.
            Label1(152).Left = Label1(162).Left + MathHelper.Min(NumItems - 1, 4) * (Label1(163).Left - Label1(162).Left) / 2
        End If
    End Sub
    ''' <summary>
    ''' Same trimming for the layout with a value area, where column 168 holds the value items and
    ''' row 179 is the gap row.
    ''' </summary>
    Sub HideDataStats2(ByVal Location As Enums._ItemLoc, ByVal NumItems As Integer)
        If Location = Enums._ItemLoc.Row And NumItems = 1 Then

            For X = 186 To 190
                Label1(X).Text = ""
            Next
            For X = 192 To 196
                Label1(X).Text = ""
            Next
        ElseIf Location = Enums._ItemLoc.Column Then
            ' Column 168 holds the value items in this layout, so label columns start one later
            ' than in HideDataStats1.
            For X = 169 + NumItems To 172
                For V = 1 To 5
                    Label1(X + 6 * (V - 1)).Text = ""
                Next
            Next
            ' Same centring, but measured from 163 and capped at 3, because here 162 holds the
            ' value caption and the label headings start at 163.
            Label1(153).Left = Label1(163).Left + MathHelper.Min(NumItems - 1, 3) * (Label1(163).Left - Label1(162).Left) / 2
        ElseIf Location = Enums._ItemLoc.SubRow And NumItems = 1 Then
            For X = 175 To 178
                Label1(X).Text = ""
            Next
            For X = 193 To 196
                Label1(X).Text = ""
            Next
            ' Moves row 185 (cells 185 to 190) up into row 179. Each cell is copied before its
            ' source is blanked, which closes the gap row when there is one sub-row.
            For X = 179 To 184

                Label1(X).Text = Label1(X + 6).Text
                Label1(X).ForeColor = Label1(X + 6).ForeColor
                Label1(X + 6).Text = ""

            Next

        End If
    End Sub
End Class

End Namespace
