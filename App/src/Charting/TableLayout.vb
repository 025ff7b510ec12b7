' Works out where a data table's items go, and computes and formats per-cell statistics for
' plotted panels. ResolveTableContents reads placement settings from the first row of entries in a
' settings array. It writes into the report options which slot (row, column, sub-row or table)
' holds data, stats or each of two grouping items, plus message lines in Headers when two items
' collide. SetupFactors builds a 1-based factor array for a break variable from the same kind of
' settings array. ComputeStatistics fills a panel's cell from its selected records, gated by the
' panel's IncludeStats flags, and GetStatisticValue reads one cell field back by those same
' numeric codes together with its formatted text.
Namespace Charting
Partial Module TableLayout
    ''' <summary>
    ''' Four items are placed. The Label location carries Data, the Title location carries Stats,
    ''' the Value location carries G1 and the Note location carries G2. Each location maps to one
    ''' contents slot: Row to TitleContents, Column to LabelContents, SubRow to ValueContents and
    ''' Table to NoteContents. A slot that is already filled when a second item lands in it becomes
    ''' Error, and at the end those errors are turned into message lines in Headers.
    ''' </summary>
    Friend Sub ResolveTableContents(kind As BRAVATRO.Enums.ParamKind, vars() As PlotData.VariableInfo, ByRef opt As ResultTypes.ReportOptions)
        'Returns info for data table display
        Dim NVars As Integer = 0
        ' VarList only receives the parsed column list and is cleared straight after; only the
        ' count left in RowSpacing is used.
        Dim VarList() As Integer
        Dim NTables As Integer
        Dim VarLevels() As Integer
        Dim TableVars() As Integer
        Dim r As Integer
        With opt
            ' Only row 0 of each setting is read; the fixed indices select the entries in vars.
            .LabelLocation = vars(106).Rows(0)
            .TitleLocation = vars(107).Rows(0)
            ' Padding and Decimals act as on/off flags for the Value and Note items: only the
            ' value 1 turns an item on.
            .Padding = vars(2).Rows(0)
            .Decimals = vars(7).Rows(0)
            ' Value and Note locations are read only when their flag is 1; otherwise they are
            ' forced to NotUsed, so every later test treats them as absent.
            .ValueLocation = If(.Padding = 1, vars(109).Rows(0), BRAVATRO.Enums._ItemLoc.NotUsed)
            .NoteLocation = If(.Decimals = 1, vars(111).Rows(0), BRAVATRO.Enums._ItemLoc.NotUsed)
            ' ColumnSpacing counts the enabled grouping items, so it is 0, 1 or 2; the Auto rules
            ' and the DataAndStats and G1/G2 table errors below test it. Example: Padding 1 and
            ' Decimals 0 gives 1.
            .ColumnSpacing = 0
            If .Padding = 1 Then
                .ColumnSpacing = .ColumnSpacing + 1
            End If
            If .Decimals = 1 Then
                .ColumnSpacing = .ColumnSpacing + 1
            End If
            ' All four slots start NotSet so later passes can tell an empty slot from a taken one
            ' and flag a second placement as Error.
            .TitleContents = BRAVATRO.Enums._TableContents.NotSet
            .LabelContents = BRAVATRO.Enums._TableContents.NotSet
            .ValueContents = BRAVATRO.Enums._TableContents.NotSet
            .NoteContents = BRAVATRO.Enums._TableContents.NotSet
            'Get the max number of columns
            Call ParserHelpers.ParseIndexList(NVars, vars(75).Rows(0), ReportSettings.SortColumnIndex, .RowSpacing, VarList, True, "")
            ' Zero falls back to 7, which also keeps the RowSpacing = 1 test in the Label Auto
            ' rule from firing.
            If .RowSpacing = 0 Then .RowSpacing = 7
            ReDim VarList(0)
            'Get the number of factors in the table
            Call ButtonFactory.ParseIndexTables(vars(129).Rows(0), vars(129).ItemCount, NTables, VarLevels, TableVars)
            ' Indent is incremented from the value opt already holds, once per table entry whose
            ' level is 1, and falls back to 7 if it is still 0. Example: levels 1, 2, 1 add 2.
            For r = 1 To NTables
                If VarLevels(r) = 1 Then .Indent += 1
            Next
            If .Indent = 0 Then .Indent = 7
            ' f records that Label and Title both began as Auto; it enables the swap near the end
            ' and is cleared when the Label rule runs with RowSpacing 1 or the Title rule places
            ' Title.
            Dim f As Boolean
            f = False
            'See which one is set to Automatic
            If .LabelLocation = BRAVATRO.Enums._ItemLoc.Auto And .TitleLocation = BRAVATRO.Enums._ItemLoc.Auto Then f = True
            ' Label pass: a fixed location writes Data into its slot. Auto is resolved here only
            ' when RowSpacing is 1; otherwise Label stays Auto for the re-adjust and fill passes
            ' below.
            Select Case .LabelLocation
                Case BRAVATRO.Enums._ItemLoc.Auto 'Gets set after we know where the columns and sub-rows go
                    If .RowSpacing = 1 Then
                        'Only do something if there is one more column, sub-row, or table variable
                        If Not .ValueLocation = BRAVATRO.Enums._ItemLoc.NotUsed Or Not .NoteLocation = BRAVATRO.Enums._ItemLoc.NotUsed Then
                            'Set the factor to where there are more than one
                            If .ColumnSpacing = 1 And _
                                (.ValueLocation = BRAVATRO.Enums._ItemLoc.SubRow Or .NoteLocation = BRAVATRO.Enums._ItemLoc.SubRow) And _
                                (.TitleLocation = BRAVATRO.Enums._ItemLoc.Column Or .TitleLocation = BRAVATRO.Enums._ItemLoc.Table) Then
                                .LabelLocation = BRAVATRO.Enums._ItemLoc.Row
                                .TitleContents = BRAVATRO.Enums._TableContents.Data
                            ' A single grouping item in a column with Title in a sub-row also
                            ' sends Label to the row.
                            ElseIf .ColumnSpacing = 1 And _
                               (.ValueLocation = BRAVATRO.Enums._ItemLoc.Column Or .NoteLocation = BRAVATRO.Enums._ItemLoc.Column) And _
                               (.TitleLocation = BRAVATRO.Enums._ItemLoc.SubRow) Then
                                .LabelLocation = BRAVATRO.Enums._ItemLoc.Row
                                .TitleContents = BRAVATRO.Enums._TableContents.Data
                            ' With both grouping items on and Title in the table, Label takes the
                            ' row only when neither grouping item is Auto or already in the row,
                            ' so the row slot is free for it.
                            ElseIf .ColumnSpacing = 2 And _
                               (.TitleLocation = BRAVATRO.Enums._ItemLoc.Table) And _
                               Not (.ValueLocation = BRAVATRO.Enums._ItemLoc.Auto) And Not (.ValueLocation = BRAVATRO.Enums._ItemLoc.Row) And _
                               Not (.NoteLocation = BRAVATRO.Enums._ItemLoc.Auto) And Not (.NoteLocation = BRAVATRO.Enums._ItemLoc.Row) Then
                                .LabelLocation = BRAVATRO.Enums._ItemLoc.Row
                                .TitleContents = BRAVATRO.Enums._TableContents.Data
                            Else
                                ' Otherwise Label goes to the table as Data, and the Title pass
                                ' may later raise NoteContents to DataAndStats.
                                .LabelLocation = BRAVATRO.Enums._ItemLoc.Table
                                .NoteContents = BRAVATRO.Enums._TableContents.Data
                            End If
                        End If
                        ' f is cleared even when nothing was placed, so RowSpacing 1 always
                        ' suppresses the final swap.
                        f = False
                    End If
                Case BRAVATRO.Enums._ItemLoc.Row
                    .TitleContents = BRAVATRO.Enums._TableContents.Data
                Case BRAVATRO.Enums._ItemLoc.Column
                    .LabelContents = BRAVATRO.Enums._TableContents.Data
                Case BRAVATRO.Enums._ItemLoc.SubRow
                    .ValueContents = BRAVATRO.Enums._TableContents.Data
                Case BRAVATRO.Enums._ItemLoc.Table
                    ' If Title is also fixed to Table, DataAndStats is written now; the Title pass
                    ' then leaves it unchanged because it skips a table slot already holding
                    ' DataAndStats.
                    If .ValueLocation = BRAVATRO.Enums._ItemLoc.NotUsed And .NoteLocation = BRAVATRO.Enums._ItemLoc.NotUsed Then
                        .NoteContents = BRAVATRO.Enums._TableContents.Data
                    ElseIf .TitleLocation = BRAVATRO.Enums._ItemLoc.Table Then
                        .NoteContents = BRAVATRO.Enums._TableContents.DataAndStats
                    Else
                        .NoteContents = BRAVATRO.Enums._TableContents.Data
                    End If
            End Select
            'Follow the same logic for the stats
            Select Case .TitleLocation
                ' Title Auto is resolved only when Indent is 1, by the same three cases as the
                ' Label rule, now testing Label's location, which the Label pass may already have
                ' resolved.
                Case BRAVATRO.Enums._ItemLoc.Auto 'Gets set after we know where the columns and sub-rows go
                    If .Indent = 1 Then
                        'Only do something if there is one more column, sub-row, or table variable
                        If Not .ValueLocation = BRAVATRO.Enums._ItemLoc.NotUsed Or Not .NoteLocation = BRAVATRO.Enums._ItemLoc.NotUsed Then
                            'Set the factor to where there are more than one
                            If .ColumnSpacing = 1 And _
                                (.ValueLocation = BRAVATRO.Enums._ItemLoc.SubRow Or .NoteLocation = BRAVATRO.Enums._ItemLoc.SubRow) And _
                                (.LabelLocation = BRAVATRO.Enums._ItemLoc.Column Or .LabelLocation = BRAVATRO.Enums._ItemLoc.Table) Then
                                ' Title goes to the row as Stats in the same cases that send Label
                                ' to the row.
                                .TitleLocation = BRAVATRO.Enums._ItemLoc.Row
                                .TitleContents = BRAVATRO.Enums._TableContents.Stats
                            ElseIf .ColumnSpacing = 1 And _
                               (.ValueLocation = BRAVATRO.Enums._ItemLoc.Column Or .NoteLocation = BRAVATRO.Enums._ItemLoc.Column) And _
                               (.LabelLocation = BRAVATRO.Enums._ItemLoc.SubRow) Then
                                .TitleLocation = BRAVATRO.Enums._ItemLoc.Row
                                .TitleContents = BRAVATRO.Enums._TableContents.Stats
                            ElseIf .ColumnSpacing = 2 And _
                               (.LabelLocation = BRAVATRO.Enums._ItemLoc.Table) And _
                               Not (.ValueLocation = BRAVATRO.Enums._ItemLoc.Auto) And Not (.ValueLocation = BRAVATRO.Enums._ItemLoc.Row) And _
                               Not (.NoteLocation = BRAVATRO.Enums._ItemLoc.Auto) And Not (.NoteLocation = BRAVATRO.Enums._ItemLoc.Row) Then
                                .TitleLocation = BRAVATRO.Enums._ItemLoc.Row
                                .TitleContents = BRAVATRO.Enums._TableContents.Stats
                            Else
                                ' When Label already sits in the table, Title joins it there and
                                ' the table slot holds both.
                                If .LabelLocation = BRAVATRO.Enums._ItemLoc.Table Then
                                    .TitleLocation = BRAVATRO.Enums._ItemLoc.Table
                                    .NoteContents = BRAVATRO.Enums._TableContents.DataAndStats
                                Else
                                    .TitleLocation = BRAVATRO.Enums._ItemLoc.Table
                                    .NoteContents = BRAVATRO.Enums._TableContents.Stats
                                End If
                            End If
                            ' Unlike the Label rule, f is cleared only when a grouping item is in
                            ' use and a placement was made.
                            f = False
                        End If
                    End If
                Case BRAVATRO.Enums._ItemLoc.Row
                    ' A fixed Title location takes Stats only if its slot is still empty. Example:
                    ' Label Row then Title Row both target the row slot, so it becomes Error.
                    .TitleContents = If(.TitleContents = BRAVATRO.Enums._TableContents.NotSet, BRAVATRO.Enums._TableContents.Stats, BRAVATRO.Enums._TableContents.[Error])
                Case BRAVATRO.Enums._ItemLoc.Column
                    .LabelContents = If(.LabelContents = BRAVATRO.Enums._TableContents.NotSet, BRAVATRO.Enums._TableContents.Stats, BRAVATRO.Enums._TableContents.[Error])
                Case BRAVATRO.Enums._ItemLoc.SubRow
                    .ValueContents = If(.ValueContents = BRAVATRO.Enums._TableContents.NotSet, BRAVATRO.Enums._TableContents.Stats, BRAVATRO.Enums._TableContents.[Error])
                Case BRAVATRO.Enums._ItemLoc.Table
                    ' The table slot can hold both items: Data becomes DataAndStats, an empty slot
                    ' becomes Stats, anything else becomes Error, and an existing DataAndStats is
                    ' kept.
                    If Not .NoteContents = BRAVATRO.Enums._TableContents.DataAndStats Then
                        If .NoteContents = BRAVATRO.Enums._TableContents.Data Then
                            .NoteContents = BRAVATRO.Enums._TableContents.DataAndStats
                        Else
                            .NoteContents = If(.NoteContents = BRAVATRO.Enums._TableContents.NotSet, BRAVATRO.Enums._TableContents.Stats, BRAVATRO.Enums._TableContents.[Error])
                        End If
                    End If
            End Select
            'Set the variables into the row, column, subrow (table should already be set)
            Select Case .ValueLocation
                ' Auto and NotUsed do nothing here; an Auto grouping item is placed by the
                ' re-adjust and fill passes that follow.
                Case BRAVATRO.Enums._ItemLoc.Auto
                Case BRAVATRO.Enums._ItemLoc.NotUsed
                Case BRAVATRO.Enums._ItemLoc.Row
                    .TitleContents = If(.TitleContents = BRAVATRO.Enums._TableContents.NotSet, BRAVATRO.Enums._TableContents.G1, BRAVATRO.Enums._TableContents.[Error])
                Case BRAVATRO.Enums._ItemLoc.Column
                    .LabelContents = If(.LabelContents = BRAVATRO.Enums._TableContents.NotSet, BRAVATRO.Enums._TableContents.G1, BRAVATRO.Enums._TableContents.[Error])
                Case BRAVATRO.Enums._ItemLoc.SubRow
                    .ValueContents = If(.ValueContents = BRAVATRO.Enums._TableContents.NotSet, BRAVATRO.Enums._TableContents.G1, BRAVATRO.Enums._TableContents.[Error])
            End Select
            Select Case .NoteLocation
                Case BRAVATRO.Enums._ItemLoc.Auto
                Case BRAVATRO.Enums._ItemLoc.NotUsed
                Case BRAVATRO.Enums._ItemLoc.Row
                    ' Note writes G2 under the same rule, so Value and Note in the same location
                    ' make that slot Error.
                    .TitleContents = If(.TitleContents = BRAVATRO.Enums._TableContents.NotSet, BRAVATRO.Enums._TableContents.G2, BRAVATRO.Enums._TableContents.[Error])
                Case BRAVATRO.Enums._ItemLoc.Column
                    .LabelContents = If(.LabelContents = BRAVATRO.Enums._TableContents.NotSet, BRAVATRO.Enums._TableContents.G2, BRAVATRO.Enums._TableContents.[Error])
                Case BRAVATRO.Enums._ItemLoc.SubRow
                    .ValueContents = If(.ValueContents = BRAVATRO.Enums._TableContents.NotSet, BRAVATRO.Enums._TableContents.G2, BRAVATRO.Enums._TableContents.[Error])
            End Select
            'Re-adjust back if all variables are on the same line (i.e. just a multi-cell table)
            If .ValueLocation = BRAVATRO.Enums._ItemLoc.SubRow And .NoteLocation = BRAVATRO.Enums._ItemLoc.NotUsed And .LabelLocation = BRAVATRO.Enums._ItemLoc.Auto And .TitleLocation = BRAVATRO.Enums._ItemLoc.Auto Then
                .LabelLocation = BRAVATRO.Enums._ItemLoc.Column
                .LabelContents = BRAVATRO.Enums._TableContents.Data
                .TitleLocation = BRAVATRO.Enums._ItemLoc.Row
                .TitleContents = BRAVATRO.Enums._TableContents.Stats
            ' With Title already in the row and one grouping item Auto, Label takes the column and
            ' the Auto grouping item the sub-row.
            ElseIf .ValueLocation = BRAVATRO.Enums._ItemLoc.Auto And .NoteLocation = BRAVATRO.Enums._ItemLoc.NotUsed And .LabelLocation = BRAVATRO.Enums._ItemLoc.Auto And .TitleLocation = BRAVATRO.Enums._ItemLoc.Row Then
                .LabelLocation = BRAVATRO.Enums._ItemLoc.Column
                .LabelContents = BRAVATRO.Enums._TableContents.Data
                .ValueLocation = BRAVATRO.Enums._ItemLoc.SubRow
                .ValueContents = BRAVATRO.Enums._TableContents.G1
            ElseIf .ValueLocation = BRAVATRO.Enums._ItemLoc.NotUsed And .NoteLocation = BRAVATRO.Enums._ItemLoc.Auto And .LabelLocation = BRAVATRO.Enums._ItemLoc.Auto And .TitleLocation = BRAVATRO.Enums._ItemLoc.Row Then
                .LabelLocation = BRAVATRO.Enums._ItemLoc.Column
                .LabelContents = BRAVATRO.Enums._TableContents.Data
                .NoteLocation = BRAVATRO.Enums._ItemLoc.SubRow
                .ValueContents = BRAVATRO.Enums._TableContents.G2
            ' With both grouping items Auto and Label or Title already in the row, G1 goes to the
            ' sub-row and G2 to the column.
            ElseIf .ValueLocation = BRAVATRO.Enums._ItemLoc.Auto And .NoteLocation = BRAVATRO.Enums._ItemLoc.Auto And .LabelLocation = BRAVATRO.Enums._ItemLoc.Row Then
                .ValueLocation = BRAVATRO.Enums._ItemLoc.SubRow
                .ValueContents = BRAVATRO.Enums._TableContents.G1
                .NoteLocation = BRAVATRO.Enums._ItemLoc.Column
                .LabelContents = BRAVATRO.Enums._TableContents.G2
            ElseIf .ValueLocation = BRAVATRO.Enums._ItemLoc.Auto And .NoteLocation = BRAVATRO.Enums._ItemLoc.Auto And .TitleLocation = BRAVATRO.Enums._ItemLoc.Row Then
                .ValueLocation = BRAVATRO.Enums._ItemLoc.SubRow
                .ValueContents = BRAVATRO.Enums._TableContents.G1
                .NoteLocation = BRAVATRO.Enums._ItemLoc.Column
                .LabelContents = BRAVATRO.Enums._TableContents.G2
            End If
            'Fill in the rows with what is left
            If .TitleContents = BRAVATRO.Enums._TableContents.NotSet Then
                ' VB applies Not before And, so this branch means Value in use with Note NotUsed;
                ' it prefers Value, then Label, then Title. The other branch prefers Value, Note,
                ' Title, then Label. Only one item moves per pass.
                If Not .ValueLocation = BRAVATRO.Enums._ItemLoc.NotUsed And .NoteLocation = BRAVATRO.Enums._ItemLoc.NotUsed Then
                    If .ValueLocation = BRAVATRO.Enums._ItemLoc.Auto Then
                        .ValueLocation = BRAVATRO.Enums._ItemLoc.Row
                        .TitleContents = BRAVATRO.Enums._TableContents.G1
                    ElseIf .LabelLocation = BRAVATRO.Enums._ItemLoc.Auto Then
                        .LabelLocation = BRAVATRO.Enums._ItemLoc.Row
                        .TitleContents = BRAVATRO.Enums._TableContents.Data
                    ElseIf .TitleLocation = BRAVATRO.Enums._ItemLoc.Auto Then
                        .TitleLocation = BRAVATRO.Enums._ItemLoc.Row
                        .TitleContents = BRAVATRO.Enums._TableContents.Stats
                    End If
                Else
                    If .ValueLocation = BRAVATRO.Enums._ItemLoc.Auto Then
                        .ValueLocation = BRAVATRO.Enums._ItemLoc.Row
                        .TitleContents = BRAVATRO.Enums._TableContents.G1
                    ElseIf .NoteLocation = BRAVATRO.Enums._ItemLoc.Auto Then
                        .NoteLocation = BRAVATRO.Enums._ItemLoc.Row
                        .TitleContents = BRAVATRO.Enums._TableContents.G2
                    ElseIf .TitleLocation = BRAVATRO.Enums._ItemLoc.Auto Then
                        .TitleLocation = BRAVATRO.Enums._ItemLoc.Row
                        .TitleContents = BRAVATRO.Enums._TableContents.Stats
                    ElseIf .LabelLocation = BRAVATRO.Enums._ItemLoc.Auto Then
                        .LabelLocation = BRAVATRO.Enums._ItemLoc.Row
                        .TitleContents = BRAVATRO.Enums._TableContents.Data
                    End If
                End If
            End If
            'Fill in the columns with what is left
            If .LabelContents = BRAVATRO.Enums._TableContents.NotSet Then
                ' The column fill moves the first Auto item in the order Value, Note, Label,
                ' Title.
                If .ValueLocation = BRAVATRO.Enums._ItemLoc.Auto Then
                    .ValueLocation = BRAVATRO.Enums._ItemLoc.Column
                    .LabelContents = BRAVATRO.Enums._TableContents.G1
                ElseIf .NoteLocation = BRAVATRO.Enums._ItemLoc.Auto Then
                    .NoteLocation = BRAVATRO.Enums._ItemLoc.Column
                    .LabelContents = BRAVATRO.Enums._TableContents.G2
                ElseIf .LabelLocation = BRAVATRO.Enums._ItemLoc.Auto Then
                    ' If the sub-row already holds a grouping item and Title is still Auto, Title
                    ' takes the column as Stats and Label stays Auto for the later passes.
                    If (.ValueContents = BRAVATRO.Enums._TableContents.G1 Or .ValueContents = BRAVATRO.Enums._TableContents.G2) And .TitleLocation = BRAVATRO.Enums._ItemLoc.Auto Then
                        .TitleLocation = BRAVATRO.Enums._ItemLoc.Column
                        .LabelContents = BRAVATRO.Enums._TableContents.Stats
                    Else
                        .LabelLocation = BRAVATRO.Enums._ItemLoc.Column
                        .LabelContents = BRAVATRO.Enums._TableContents.Data
                    End If
                ElseIf .TitleLocation = BRAVATRO.Enums._ItemLoc.Auto Then
                    .TitleLocation = BRAVATRO.Enums._ItemLoc.Column
                    .LabelContents = BRAVATRO.Enums._TableContents.Stats
                End If
            End If
            'Place items in the sub-row
            If .ValueContents = BRAVATRO.Enums._TableContents.NotSet Then
                ' The sub-row fill uses the order Value, Note, Title, Label, the same order as the
                ' row fill's second branch.
                If .ValueLocation = BRAVATRO.Enums._ItemLoc.Auto Then
                    .ValueLocation = BRAVATRO.Enums._ItemLoc.SubRow
                    .ValueContents = BRAVATRO.Enums._TableContents.G1
                ElseIf .NoteLocation = BRAVATRO.Enums._ItemLoc.Auto Then
                    .NoteLocation = BRAVATRO.Enums._ItemLoc.SubRow
                    .ValueContents = BRAVATRO.Enums._TableContents.G2
                ElseIf .TitleLocation = BRAVATRO.Enums._ItemLoc.Auto Then
                    .TitleLocation = BRAVATRO.Enums._ItemLoc.SubRow
                    .ValueContents = BRAVATRO.Enums._TableContents.Stats
                ElseIf .LabelLocation = BRAVATRO.Enums._ItemLoc.Auto Then
                    .LabelLocation = BRAVATRO.Enums._ItemLoc.SubRow
                    .ValueContents = BRAVATRO.Enums._TableContents.Data
                End If
            End If
            'Now place the stats in the previous two or in the table
            If .NoteContents = BRAVATRO.Enums._TableContents.NotSet Then
                ' Stats are preferred in the table; Label goes there as Data only if Title was
                ' already placed elsewhere.
                If .TitleLocation = BRAVATRO.Enums._ItemLoc.Auto Then
                    .TitleLocation = BRAVATRO.Enums._ItemLoc.Table
                    .NoteContents = BRAVATRO.Enums._TableContents.Stats
                ElseIf .LabelLocation = BRAVATRO.Enums._ItemLoc.Auto Then
                    .LabelLocation = BRAVATRO.Enums._ItemLoc.Table
                    .NoteContents = BRAVATRO.Enums._TableContents.Data
                ' If nothing Auto is left, the table slot is still empty and both grouping items
                ' are on, the slot is marked ErrorG1G2Table, unless another slot already shows
                ' Error.
                ElseIf .ColumnSpacing = 2 AndAlso Not .LabelContents = BRAVATRO.Enums._TableContents.[Error] And Not .TitleContents = BRAVATRO.Enums._TableContents.[Error] And Not .ValueContents = BRAVATRO.Enums._TableContents.[Error] Then
                    .NoteContents = BRAVATRO.Enums._TableContents.ErrorG1G2Table
                End If
            End If
            'If the table used automatic item placement and there are not enough sub-row or columns, reverse them back
            If f Then
                ' The swap runs only when both items started as Auto and no Auto rule cleared f.
                ' Example: Indent 2 and RowSpacing 5 move Data to where Stats were and Stats to
                ' where Data were; the new slots are overwritten directly, without the NotSet
                ' checks.
                If .Indent < .RowSpacing Then
                    Dim tc As BRAVATRO.Enums._ItemLoc
                    tc = .LabelLocation
                    .LabelLocation = .TitleLocation
                    Select Case .LabelLocation
                        Case BRAVATRO.Enums._ItemLoc.Row
                            .TitleContents = BRAVATRO.Enums._TableContents.Data
                        Case BRAVATRO.Enums._ItemLoc.Column
                            .LabelContents = BRAVATRO.Enums._TableContents.Data
                        Case BRAVATRO.Enums._ItemLoc.SubRow
                            .ValueContents = BRAVATRO.Enums._TableContents.Data
                        Case BRAVATRO.Enums._ItemLoc.Table
                            .NoteContents = BRAVATRO.Enums._TableContents.Data
                    End Select
                    .TitleLocation = tc
                    Select Case .TitleLocation
                        Case BRAVATRO.Enums._ItemLoc.Row
                            .TitleContents = BRAVATRO.Enums._TableContents.Stats
                        Case BRAVATRO.Enums._ItemLoc.Column
                            .LabelContents = BRAVATRO.Enums._TableContents.Stats
                        Case BRAVATRO.Enums._ItemLoc.SubRow
                            .ValueContents = BRAVATRO.Enums._TableContents.Stats
                        Case BRAVATRO.Enums._ItemLoc.Table
                            .NoteContents = BRAVATRO.Enums._TableContents.Stats
                    End Select
                End If
            End If
            ' A filled sub-row with an empty row slot becomes ErrorNoRow; an Error already in the
            ' sub-row is left as it is.
            If .TitleContents = BRAVATRO.Enums._TableContents.NotSet And _
               Not .ValueContents = BRAVATRO.Enums._TableContents.NotSet And Not .ValueContents = BRAVATRO.Enums._TableContents.[Error] Then
                .ValueContents = BRAVATRO.Enums._TableContents.ErrorNoRow
            End If
            'Error Condition: complaint if both Data and Stats were requested and there is no sub-row
            If .NoteContents = BRAVATRO.Enums._TableContents.DataAndStats And .ColumnSpacing = 0 Then
                .NoteContents = BRAVATRO.Enums._TableContents.[Error]
            End If
            ' Alignment ends as the number of message lines written, and stays 0 when there is no
            ' error.
            .Alignment = 0
            If .TitleContents = BRAVATRO.Enums._TableContents.[Error] Or _
                .LabelContents = BRAVATRO.Enums._TableContents.[Error] Or _
                .ValueContents = BRAVATRO.Enums._TableContents.[Error] Or _
                .ValueContents = BRAVATRO.Enums._TableContents.ErrorNoRow Or _
                .NoteContents = BRAVATRO.Enums._TableContents.[Error] Or _
                .NoteContents = BRAVATRO.Enums._TableContents.ErrorG1G2Table Then
                'Dimension the error message
                ReDim .Headers(6)
                .Headers(1) = StringTable2.GetText(891262)
                .Headers(2) = StringTable2.GetText(891262)
                If .TitleContents = BRAVATRO.Enums._TableContents.[Error] Then
                    .Alignment = .Alignment + 1
                    .Headers(.Alignment) = .Headers(.Alignment) & StringTable2.GetText(891277)
                End If
                If .LabelContents = BRAVATRO.Enums._TableContents.[Error] Then
                    .Alignment = .Alignment + 1
                    .Headers(.Alignment) = .Headers(.Alignment) & StringTable2.GetText(891435)
                End If
                If .ValueContents = BRAVATRO.Enums._TableContents.[Error] Then
                    .Alignment = .Alignment + 1
                    .Headers(.Alignment) = .Headers(.Alignment) & StringTable2.GetText(891599)
                End If
                If .ValueContents = BRAVATRO.Enums._TableContents.ErrorNoRow Then
                    .Alignment = 1
                    .Headers(.Alignment) = StringTable2.GetText(891765)
                    .Alignment = .Alignment + 1
                    .Headers(.Alignment) = StringTable2.GetText(891941)
                End If
                If .NoteContents = BRAVATRO.Enums._TableContents.[Error] Then
                    .Alignment = 1
                    .Headers(.Alignment) = StringTable2.GetText(891982)
                    .Alignment = .Alignment + 1
                    .Headers(.Alignment) = StringTable2.GetText(892170)
                End If
                If .NoteContents = BRAVATRO.Enums._TableContents.ErrorG1G2Table Then
                    .Alignment = 1
                    .Headers(.Alignment) = StringTable2.GetText(892251)
                    .Alignment = .Alignment + 1
                    .Headers(.Alignment) = StringTable2.GetText(892431)
                End If
            Else
                ' A one-element Headers with Alignment 0 marks a layout that resolved without
                ' errors.
                ReDim .Headers(0)
            End If
        End With
    End Sub

    ''' <summary> Calculates the statistics of a variable for the data rows of one panel cell
    '''  </summary>
    ''' <param name="records"> Data rows of the panel </param>
    ''' <param name="factor"> Variable whose statistics are calculated </param>
    ''' <param name="weight"> Frequency variable (VarNo = 0 if none) </param>
    ''' <param name="panel"> Panel information.  Returns the statistics in its cell </param>
    ''' <param name="form"> Output form for progress notes </param>
    ''' <remarks></remarks>
    Friend Sub ComputeStatistics(ByRef records() As PlotData.SelectedRecord, ByRef factor As StatisticalTypes.FactorType, ByRef weight As ValueModule.ValueType, ByRef panel As ResultTypes.PanelData, ByRef form As BRAVATRO.PanelFrm)
        'Initialize values
        panel.Cell.N = 0
        ' Every statistic is reset first, so a stat that is not requested, or that has too little
        ' weight to compute, is left as Nothing rather than holding a value from an earlier call.
        panel.Cell.NMissing = 0
        panel.Cell.Sum = Nothing
        panel.Cell.Mean = Nothing
        panel.Cell.Median = Nothing
        panel.Cell.StdDev = Nothing
        panel.Cell.StdError = Nothing
        panel.Cell.CV = Nothing
        panel.Cell.GeoMeanCV = Nothing
        panel.Cell.Min = Nothing
        panel.Cell.Max = Nothing
        panel.Cell.Range = Nothing
        panel.Cell.IQR = Nothing
        panel.Cell.Pctile10 = Nothing
        panel.Cell.Pctile25 = Nothing
        panel.Cell.Pctile75 = Nothing
        panel.Cell.Pctile90 = Nothing
        panel.Cell.Variance = Nothing
        panel.Cell.MeanAD = Nothing
        panel.Cell.Skewness = Nothing
        panel.Cell.Kurtosis = Nothing
        panel.Cell.LowerCI = Nothing
        panel.Cell.UpperCI = Nothing
        'Move the data into an array (zx)
        Dim r As Integer
        Dim zq As Double
        Dim c As Integer
        Dim Min As Double
        Dim d2 As Integer
        Dim zw As Double()
        Dim zv As Double
        Dim Max As Double, zz As Double
        Dim ObsRow As Integer
        Dim WeightObj As Object, ValueObj As Object
        ' zx holds the weight and rr the value of each kept observation, both 1-based in
        ' collection order, with c as their count. The arrays are sized for the case where every
        ' row is kept.
        Dim zx(panel.NumRows) As Double
        Dim rr(panel.NumRows) As Double
        c = 0
        ' A progress note is appended and AppHelpers.Tick called every 1000 rows.
        For r = 1 To panel.NumRows
            If (r Mod 1000) = 0 Then
                AppHelpers.Tick()
                Call RichTextHelper.AppendNote(form.RichTextBox_Notes, StringTable2.GetText(889892) & r)
            End If
            ' With a break value set, a row is kept only if its break column equals that value.
            ' Then, unless IncludeAll is set, a row flagged 1 in any group whose Excluded entry is
            ' 1 is dropped.
            If panel.BreakValue > 0 Then
                ' CInt of True is -1, which IIf treats as true, so d2 is 1 on a match and 0
                ' otherwise.
                d2 = CInt(IIf(CInt(records(r).Values(panel.BreakIndex) = panel.BreakValue), 1, 0))
                If d2 = 1 Then
                    If panel.IncludeAll = 0 Then
                        For r1 As Integer = 1 To panel.NumGroups
                            If panel.Excluded(r1) = 1 AndAlso records(r).Values(r1) = 1 Then
                                d2 = 0
                            End If
                        Next
                    End If
                End If
            Else
                ' Without a break value the same group exclusion applies, and IncludeAll nonzero
                ' keeps every row.
                If panel.IncludeAll = 0 Then
                    d2 = 1
                    For r1 As Integer = 1 To panel.NumGroups
                        If panel.Excluded(r1) = 1 AndAlso records(r).Values(r1) = 1 Then
                            d2 = 0
                        End If
                    Next
                Else
                    d2 = 1
                End If
            End If
            ' ObsRow maps the selected record to its observation row, from which both the weight
            ' and the value are read.
            If Not d2 = 0 Then
                ObsRow = records(r).obsIndex
                ' A missing or negative weight becomes 0; without a weight variable each row
                ' weighs 1.
                If weight.VarNo > 0 Then
                    weight.Row = ObsRow
                    WeightObj = ExportHelpers.GetRowValue(weight)
                    If Not weight.IsMissing Then
                        zq = MathHelper.ReadDouble(WeightObj)
                        If zq < 0 Then zq = 0
                    Else
                        zq = 0
                    End If
                Else : zq = 1
                End If
                ' Only positive weights add to the statistics, and N and Sum are weighted.
                ' Example: a row with weight 3 and value 2 adds 3 to N and 6 to Sum, while a
                ' missing value with weight 3 adds 3 to NMissing.
                If zq > 0 Then
                    factor.Var.Row = ObsRow
                    ValueObj = ExportHelpers.GetRowValue(factor.Var)
                    If Not factor.Var.IsMissing Then
                        c += 1
                        zx(c) = zq
                        rr(c) = ValueObj
                        panel.Cell.N += zq
                        panel.Cell.Sum += zq * ValueObj
                    Else
                        panel.Cell.NMissing += zq
                    End If
                Else
                    ' A zero weight counts as one missing row, not as its weight.
                    panel.Cell.NMissing += 1
                End If
            End If
        Next
        'Now, all the values should be in the array zx
        If c > 0 Then
            ' c > 0 implies at least one positive weight, so N is positive and the weighted mean
            ' zz is defined.
            zz = panel.Cell.Sum / panel.Cell.N
            ' IncludeStats entries are nonzero flags indexed by the codes GetStatisticValue uses,
            ' such as 4 for mean, 9 for median and 13 to 17 for IQR and percentiles.
            If panel.IncludeStats(4) Then
                panel.Cell.Mean = zz
            End If
            ' Medians and percentiles need sorted values; 20 and 22 are included because median_ad
            ' and geomean_cv are built from the median.
            If Not panel.IncludeStats(9) = 0 Or Not panel.IncludeStats(14) = 0 Or Not panel.IncludeStats(15) = 0 Or _
               Not panel.IncludeStats(16) = 0 Or Not panel.IncludeStats(17) = 0 Or Not panel.IncludeStats(13) = 0 Or _
               Not panel.IncludeStats(20) = 0 Or Not panel.IncludeStats(22) = 0 Then
                Dim SortedLoc() As Integer
                ReDim SortedLoc(c)
                ' SortIndices2 fills SortedLoc with the order of the c values in rr, and every
                ' quantile below reads through that index.
                RankUtilities.SortIndices2(c, rr, SortedLoc)
                If weight.VarNo > 0 Then
                    'Get the cumulative proportion (zw)
                    ReDim zw(c)
                    ' zw(k) is the total weight of the k smallest values. Example: sorted weights
                    ' 2, 1, 3 give zw 2, 3, 6, so zw(c) equals N.
                    zw(1) = zx(SortedLoc(1))
                    For r = 2 To c
                        If (r Mod 1000) = 0 Then
                            AppHelpers.Tick()
                            Call RichTextHelper.AppendNote(form.RichTextBox_Notes, StringTable2.GetText(268331) & r)
                        End If
                        zw(r) = zx(SortedLoc(r)) + zw(r - 1)
                    Next
                Else
                    ' Unweighted, a one-slot zw is passed, and ComputeQuantile receives
                    ' weight.VarNo as 0.
                    ReDim zw(1)
                End If
                'Warning! Sent array starts with loc(0) which is probably empty but Sent
                panel.Cell.Median = Percentiles2.ComputeQuantile(1, 0.5, c, rr, SortedLoc, weight.VarNo, zw)
                panel.Cell.Pctile10 = Percentiles2.ComputeQuantile(1, 0.1, c, rr, SortedLoc, weight.VarNo, zw)
                panel.Cell.Pctile25 = Percentiles2.ComputeQuantile(1, 0.25, c, rr, SortedLoc, weight.VarNo, zw)
                panel.Cell.Pctile75 = Percentiles2.ComputeQuantile(1, 0.75, c, rr, SortedLoc, weight.VarNo, zw)
                panel.Cell.Pctile90 = Percentiles2.ComputeQuantile(1, 0.9, c, rr, SortedLoc, weight.VarNo, zw)
                ' IQR is the 75th minus the 25th percentile of the same weighted distribution.
                panel.Cell.IQR = panel.Cell.Pctile75 - panel.Cell.Pctile25
                panel.Cell.Pctile90 = Percentiles2.ComputeQuantile(1, 0.9, c, rr, SortedLoc, weight.VarNo, zw)
            End If
            ' Moments, min and max are gathered in a single pass over the arrays in collection
            ' order whenever any stat that needs them is on.
            If panel.IncludeStats(5) Or panel.IncludeStats(21) Or panel.IncludeStats(22) Or _
               panel.IncludeStats(10) Or panel.IncludeStats(11) Or panel.IncludeStats(12) Or _
               panel.IncludeStats(6) Or panel.IncludeStats(18) Or panel.IncludeStats(23) Or _
               panel.IncludeStats(24) Or panel.IncludeStats(19) Or panel.IncludeStats(20) Or _
               panel.IncludeStats(7) Or panel.IncludeStats(8) Then
                Dim SX2 As Double, SX3 As Double, SX4 As Double, SAD As Double, zo As Double
                SX2 = 0 : SX3 = 0 : SX4 = 0 : zo = 0 : SAD = 0
                For r = 1 To c
                    zv = rr(r)
                    ' Min and Max start from the first kept value, so no sentinel is needed.
                    If r = 1 Then
                        Min = zv : Max = zv
                    Else
                        If zv < Min Then Min = zv
                        If zv > Max Then Max = zv
                    End If
                    ' zq is the deviation from the weighted mean. SX2, SX3 and SX4 sum its
                    ' weighted powers, SAD its weighted absolute value, and zo the weighted
                    ' absolute deviation from the median.
                    zq = MathHelper.SafeAdd(zv, -zz)
                    SX2 += zq * zq * zx(r)
                    SX3 += zq * zq * zq * zx(r)
                    SX4 += zq * zq * zq * zq * zx(r)
                    SAD += System.Math.Abs(zq) * zx(r)
                    zo += System.Math.Abs(MathHelper.SafeAdd(zv, -panel.Cell.Median)) * zx(r)
                Next
                ' MeanAD and MedianAD are weighted sums divided by the total weight N.
                If (panel.IncludeStats(22) Or panel.IncludeStats(19) Or panel.IncludeStats(20)) Then
                    ' N is the total weight, so this needs more than one unit of weight, not more
                    ' than one row.
                    If panel.Cell.N > 1 Then
                        panel.Cell.MeanAD = SAD / panel.Cell.N
                        panel.Cell.MedianAD = zo / panel.Cell.N
                        If panel.Cell.Median <> 0 Then
                            ' GeoMeanCV stores the median absolute deviation divided by the
                            ' median, and is skipped when the median is 0.
                            panel.Cell.GeoMeanCV = panel.Cell.MedianAD / panel.Cell.Median
                        End If
                    End If
                End If
                If panel.IncludeStats(5) Or panel.IncludeStats(21) Or panel.IncludeStats(6) Or _
                  panel.IncludeStats(18) Or panel.IncludeStats(23) Or panel.IncludeStats(24) Or _
                  panel.IncludeStats(7) Or panel.IncludeStats(8) Then
                    If panel.Cell.N > 1 Then
                        ' This is the sample variance with frequency weights, SX2 / (N - 1).
                        ' Example: values 2 and 4 with weight 1 each give mean 3, SX2 2, variance
                        ' 2, StdDev about 1.414 and StdError 1.
                        panel.Cell.Variance = Math.Abs(SX2 / (panel.Cell.N - 1))
                        panel.Cell.StdDev = Math.Sqrt(panel.Cell.Variance)
                        panel.Cell.StdError = panel.Cell.StdDev / Math.Sqrt(panel.Cell.N)
                        ' The limits are the mean plus and minus the 0.975 t quantile with N - 1
                        ' degrees of freedom times StdError, a two-sided 95% interval.
                        panel.Cell.LowerCI = zz - MathHelper2.TQuantile(0.975, panel.Cell.N - 1) * panel.Cell.StdError
                        panel.Cell.UpperCI = zz + MathHelper2.TQuantile(0.975, panel.Cell.N - 1) * panel.Cell.StdError
                    End If
                    If panel.IncludeStats(23) Or panel.IncludeStats(24) Then
                        If panel.Cell.N > 0 Then
                            ' Skewness and kurtosis use moments divided by N rather than N - 1: m3
                            ' / m2^1.5 and m4 / m2^2, with no 3 subtracted from kurtosis.
                            panel.Cell.Skewness = (SX3 / panel.Cell.N) / ((SX2 / panel.Cell.N) ^ 1.5)
                            panel.Cell.Kurtosis = (SX4 / panel.Cell.N) / ((SX2 / panel.Cell.N) ^ 2)
                        End If
                    End If
                    If panel.IncludeStats(21) Then
                        ' CV is StdDev over the mean, and is left Nothing when the mean is 0.
                        If Not zz = 0 Then panel.Cell.CV = panel.Cell.StdDev / zz
                    End If
                End If
                ' With a total weight below 1, such as a single row weighted 0.5, Min, Max and
                ' Range stay Nothing.
                If panel.Cell.N >= 1 Then
                    panel.Cell.Min = Min
                    panel.Cell.Max = Max
                    panel.Cell.Range = Max - Min
                End If
            End If
        End If
    End Sub

    ''' <summary> Returns a statistic of a panel cell with its formatted text </summary>
    ''' <param name="statType"> Type of information, 1=n, 2=n missing, 3=sum, 4=mean, ... </param>
    ''' <param name="cell"> Statistics of the cell </param>
    ''' <param name="fmt"> Format of the text </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetStatisticValue(ByVal statType As Integer, ByVal cell As ResultTypes.PanelCell, ByVal fmt As String) As ResultTypes.Cell2
        Dim result As ResultTypes.Cell2
        Dim zx As Object
        ' Codes match the IncludeStats indices used by ComputeStatistics. An unlisted code leaves
        ' zx as Nothing, which is still passed to FormatNumber, and Value keeps the raw field
        ' beside its formatted Text.
        Select Case statType
            Case 1 : zx = cell.N '"n"
            Case 2 : zx = cell.NMissing 'n missing"
            Case 4 : zx = cell.Mean 'mean"
            Case 9 : zx = cell.Median 'median"
            Case 5 : zx = cell.StdDev 'std dev"
            Case 6 : zx = cell.StdError 'std error"
            Case 3 : zx = cell.Sum ''sum"
            Case 21 : zx = cell.CV '"cv"
            Case 22 : zx = cell.GeoMeanCV '"geomean_cv"
            Case 10 : zx = cell.Min 'min"
            Case 11 : zx = cell.Max 'max"
            Case 12 : zx = cell.Range 'range"
            Case 13 : zx = cell.IQR 'iqr"
            Case 14 : zx = cell.Pctile10 'Pctile_10"
            Case 15 : zx = cell.Pctile25 'Pctile_25"
            Case 16 : zx = cell.Pctile75 'Pctile_75"
            Case 17 : zx = cell.Pctile90 'Pctile_90"
            Case 18 : zx = cell.Variance 'Variance"
            Case 19 : zx = cell.MeanAD 'mean_ad"
            Case 20 : zx = cell.MedianAD 'median_ad"
            Case 23 : zx = cell.Skewness '"skewness"
            Case 24 : zx = cell.Kurtosis '"kurtosis"
            Case 7 : zx = cell.LowerCI '"lowerci"
            Case 8 : zx = cell.UpperCI '"upperci"
        End Select
        result.Value = zx
        result.Text = FormatHelpers.FormatNumber(zx, fmt)
        Return result
    End Function

    ''' <summary> Dimensions factors() for a break variable
    ''' </summary> 
    ''' <param name="breakType"> Type of break (1 to 4), selects the modules holding the settings </param>
    ''' <param name="breakParm"> Returned with the number of variables (NumYVars) </param>
    ''' <param name="factors"> () of factors for each break variable </param>
    ''' <param name="numTableVars"> Returns the number of numeric variables </param>
    ''' <param name="numMiddleVars"> Returns the number of text and middle variables </param>
    ''' <param name="numMissing"> Number of missing values, used for redim'ing missing in factors() </param>
    ''' <param name="missing"> () of missing values </param>
    ''' <param name="variables"> () of all variables that could be a factor </param>
    ''' <remarks></remarks>
    Public Sub SetupFactors(ByRef breakType As Integer, ByRef breakParm As PlotData.BreakParmType, ByRef factors() As StatisticalTypes.FactorType, ByRef numTableVars As Integer, ByRef numMiddleVars As Integer, ByRef numMissing As Integer, ByRef missing() As Object, ByRef variables() As PlotData.VariableInfo)
        ' b, zv and c record which lists to parse: b the text variables, zv the numeric table
        ' variables and c the middle variables.
        Dim zt As Integer, zu As Integer, b As Boolean, zv As Boolean, c As Boolean
        Dim iUpper As Integer, iMin As Integer, iWidth As Integer, iCount As Integer
        Dim iText As Integer, iMiddle As Integer, iNumeric As Integer, iDecimals As Integer
        Dim zUpper As String
        Dim zIntervals As Integer, zDecimals As Integer
        Dim zMin As Double, zWidth As Double
        Dim NText As Integer, NMiddle As Integer
        Dim TextVars() As Integer, NumVars() As Integer
        Dim zc As Integer, r As Integer
        'mark the modules that hold the settings of the break variables
        '    zt = index of the module selecting whether the variables are used
        '    zu = index of the module selecting the type of the variables
        Dim zw As Integer = -1, zx As Integer = -1
        ' breakType picks the settings indices: 1 and 2 share one set and 3 and 4 another. Only 2
        ' and 4 name variable lists, so types 1 and 3 parse none, and any other value leaves every
        ' index 0.
        Select Case breakType
            Case 1
                zt = 90 : zu = 91 : iUpper = 8 : iMin = 122 : iWidth = 123 : iCount = 10
                iText = 0 : iMiddle = 0 : iNumeric = 0 : iDecimals = 42
            Case 2
                zt = 90 : zu = 91 : iUpper = 8 : iMin = 122 : iWidth = 123 : iCount = 10
                ' The middle and numeric lists read the same setting, 9 here and 4 for type 4, and
                ' zx decides which role its variables take.
                iText = 6 : iMiddle = 9 : iNumeric = 9 : iDecimals = 42
            Case 3
                zt = 92 : zu = 93 : iUpper = 3 : iMin = 120 : iWidth = 121 : iCount = 5
                iText = 0 : iMiddle = 0 : iNumeric = 0 : iDecimals = 43
            Case 4
                zt = 92 : zu = 93 : iUpper = 3 : iMin = 120 : iWidth = 121 : iCount = 5
                iText = 1 : iMiddle = 4 : iNumeric = 4 : iDecimals = 43
        End Select
        ' zw and zx stay -1 when their index is 0, a value that matches no case below.
        If zt > 0 Then zw = variables(zt).Rows(0)
        If zu > 0 Then zx = variables(zu).Rows(0)
        ' zUpper is kept as text and copied unparsed into each middle factor's UpperLimits.
        If iUpper > 0 Then zUpper = variables(iUpper).Rows(0)
        If iCount > 0 Then zIntervals = MathHelper.ReadDouble(variables(iCount).Rows(0))
        ' A non-numeric minimum, or a break type with no minimum index, falls back to -1.7E+308.
        If iMin > 0 Then
            If IsNumeric(variables(iMin).Rows(0)) Then
                zMin = MathHelper.ReadDouble(variables(iMin).Rows(0))
            Else : zMin = -1.7E+308
            End If
        Else : zMin = -1.7E+308
        End If
        If iWidth > 0 Then
            If IsNumeric(variables(iWidth).Rows(0)) Then
                ' A zero or non-numeric width also falls back to -1.7E+308.
                zWidth = MathHelper.ReadPositiveDouble(variables(iWidth).Rows(0))
                If zWidth = 0 Then zWidth = -1.7E+308
            Else : zWidth = -1.7E+308
            End If
        Else : zWidth = -1.7E+308
        End If
        ' This decimals setting is applied to every factor's DecimalPlaces.
        If iDecimals > 0 Then zDecimals = MathHelper.ReadDouble(variables(iDecimals).Rows(0))
        'Need to know where "rows" are "go"
        b = False : zv = False : c = False
        ' zw 0 enables the text list only. zw 1 also enables numeric variables, as table variables
        ' when zx is 0 or as middle variables when zx is 1; other values parse nothing.
        Select Case zw
            Case 0
                b = True
            Case 1
                b = True
                Select Case zx
                    Case 0 : zv = True
                    Case 1 : c = True
                End Select
        End Select
        ' Text variables are parsed whenever zw is 0 or 1 and the break type names a text list.
        If b And iText > 0 Then
            Call ParserHelpers.ParseIndexList(0, variables(iText).Rows(0), ReportSettings.SortColumnIndex, NText, TextVars, False, "")
        End If
        If c Then
            If iMiddle > 0 Then
                Call ParserHelpers.ParseIndexList(0, variables(iMiddle).Rows(0), ReportSettings.SortColumnIndex, NMiddle, NumVars, False, "")
            End If
        ElseIf zv AndAlso iNumeric > 0 Then
            ' numTableVars is assigned only here; when this branch does not run it keeps the value
            ' the caller passed in, and that value is counted below.
            Call ParserHelpers.ParseIndexList(0, variables(iNumeric).Rows(0), ReportSettings.SortColumnIndex, numTableVars, NumVars, False, "")
        End If
        ' NumYVars is the total factor count; with zero the Sub returns before factors is touched.
        breakParm.NumYVars = NText + NMiddle + numTableVars
        If breakParm.NumYVars = 0 Then Exit Sub
        ' factors is 1-based with slot 0 unused. Example: 2 text and 3 table variables give text
        ' factors in slots 1 and 2 and numeric ones in slots 3 to 5.
        ReDim factors(breakParm.NumYVars)
        zc = 0
        ' Order matters: text factors come first with inputtype 0 and also go through InitFactor,
        ' then middle ones with inputtype 1 and the upper limits text, then table ones with
        ' inputtype 2 and the interval settings.
        For r = 1 To NText
            zc += 1
            With factors(zc)
                .Var.VarNo = TextVars(r)
                .Var.Format = ExportHelpers.GetVariableFormat(TextVars(r))
                .inputtype = 0
                .DecimalPlaces = zDecimals
                .Var.InternalType = BRAVATRO.Enums._InternalType.Text
                ' Each factor's value order is parsed here and again in the final loop, after its
                ' missing values are copied.
                Call ExportHelpers.ParseValueOrder(factors(zc).Var)
                Call ExportHelpers.InitFactor(factors(zc))
            End With
        Next
        For r = 1 To NMiddle
            zc += 1
            With factors(zc)
                .Var.VarNo = NumVars(r)
                .Var.Format = ExportHelpers.GetVariableFormat(NumVars(r))
                .inputtype = 1
                .DecimalPlaces = zDecimals
                .UpperLimits = zUpper
                .Var.InternalType = BRAVATRO.Enums._InternalType.Numeric
                Call ExportHelpers.ParseValueOrder(factors(zc).Var)
            End With
        Next
        ' numMiddleVars counts text and middle factors together, and they fill the first
        ' numMiddleVars slots.
        numMiddleVars = NMiddle + NText
        ' NumVars holds either the middle list or the table list, never both, because only one of
        ' the two parse calls runs.
        For r = 1 To numTableVars
            zc += 1
            With factors(zc)
                .Var.VarNo = NumVars(r)
                .Var.Format = ExportHelpers.GetVariableFormat(NumVars(r))
                .inputtype = 2
                .DecimalPlaces = zDecimals
                .NumIntervals = zIntervals
                .IntervalWidth = zWidth
                .IntervalMin = zMin
                .Var.InternalType = BRAVATRO.Enums._InternalType.Numeric
                Call ExportHelpers.ParseValueOrder(factors(zc).Var)
            End With
        Next
        ' Every factor then gets its format, name and label from its variable number, a copy of
        ' missing(1..numMissing), and a final ParseValueOrder once the missing values are set.
        For zc = 1 To breakParm.NumYVars
            With factors(zc)
                .Var.Format = ExportHelpers.GetVariableFormat(.Var.VarNo)
                .VarName = ExportHelpers.BuildLabel(0, 0, 0, .Var.VarNo)
                .VarLabel = ExportHelpers.GetVariableLabel(.Var.VarNo)
                If numMissing > 0 Then
                    .Var.NumMissing = numMissing
                    ' Each factor gets its own Missing array of size numMissing, with slot 0
                    ' unused.
                    ReDim factors(zc).Var.Missing(numMissing)
                    For r = 1 To numMissing
                        .Var.Missing(r) = missing(r)
                    Next
                End If
                Call ExportHelpers.ParseValueOrder(factors(zc).Var)
            End With
        Next
    End Sub
End Module
End Namespace
