' Turns an analysis panel's options and annotation files into the per-spot labels and save
' settings of a DataSourceItem, then adjusts p-values for multiple testing. ApplyStage, and
' ApplyStageAlternate, which differs only in stage 5, is called once per stage number. Stage 0
' reads numeric options and stage 1 loads the map file's spot ids into gApp.spotId, with gApp.sort
' ordering them. Stages 2 and 3 match annotation id lists against those spots through
' ResolveSpotMapping, stage 4 settles each spot's final label, and stage 5 picks the columns for
' saved results and ids. gApp.M_Analysis_Level_Assign is the shared per-spot state: 0 unassigned,
' -1 excluded, a positive value a label number. LoadFileRecord reads the binary map record,
' ProcessRecord fills missing spot values, and AdjustPValues applies Bonferroni or
' Benjamini-Hochberg.
Imports BRAVATRO.Enums

Namespace Charting
Module SpotProcessing

    ''' <summary>
    ''' Runs the one setup stage chosen by iRow. Each later stage reads gApp fields that earlier
    ''' stages fill, so stages go 0 to 5 in order. Every failure sets Err.Description from
    ''' StringTable2 and raises error 33000, which leaves the stage with gApp partly updated.
    ''' iOption is not read here.
    ''' </summary>
    Public Sub ApplyStage(ByRef iRow As Integer, ByRef gApp As TestResultTypes.DataSourceItem, ByRef a_Programs() As PlotData.VariableInfo, ByRef iOption As Integer)

        Dim i, j, k, idx, gRow As Integer
        Select Case iRow
            Case 0 'Init Default Options
                Dim rc As Integer
                ' Parses the option text of annotation slot 10 into gApp.mapFactors. An rc below 1
                ' is a failure, and stage 1 reads mapFactors(1), so that entry has to exist.
                ExportHelpers.InitFactors(a_Programs(gApp.ndx_annoLabel(10)).asnVar(0), 0, 0, rc, gApp.mapFactors)
                If (rc < 1) Then
                    Err.Description = StringTable2.GetText(1021741)
                    Err.Raise(33000)
                End If
                gApp.mapFactors(1).Var.InternalType = _InternalType.Text

                ' An index of 0 or below means the option is absent, and the field keeps its
                ' current value; the same rule holds for fdr and the three alg switches.
                If gApp.ndx_alpha > 0 Then
                    ' Forces alpha into [1E-100, 1]: -0.05 becomes 0.05, 0 becomes 1E-100 and 3
                    ' becomes 1.
                    gApp.alpha = Math.Abs(a_Programs(gApp.ndx_alpha).asnVar(0))
                    If gApp.alpha < 1.0E-100 Then
                        gApp.alpha = 1.0E-100
                    End If
                    If gApp.alpha > 1.0 Then
                        gApp.alpha = 1.0
                    End If
                End If

                If gApp.ndx_fdr > 0 Then
                    gApp.fdr = a_Programs(gApp.ndx_fdr).asnVar(0)
                End If


                If gApp.ndx_alg_burtet > 0 Then
                    gApp.alg_burtet = a_Programs(gApp.ndx_alg_burtet).asnVar(0)
                End If
                If gApp.ndx_alg_remove_correlated > 0 Then
                    gApp.alg_remove_correlated = a_Programs(gApp.ndx_alg_remove_correlated).asnVar(0)
                End If
                If gApp.ndx_alg_auto_remove_correlated > 0 Then
                    gApp.alg_auto_remove_correlated = a_Programs(gApp.ndx_alg_auto_remove_correlated).asnVar(0)
                End If

            Case 1 'Read map file if it exists
                Dim ma(0) As MicroarrayFiles.MAFileType
                ' Row 1 of the map factor's variable holds the map file name, read as text.
                gApp.mapFactors(1).Var.Row = 1
                gApp.mapFactors(1).Var.InternalType = _InternalType.Text
                ma(0).FileIn = ExportHelpers.GetRowValue(gApp.mapFactors(1).Var)
                ' An empty name or a missing file leaves gApp.m and the spot arrays from any
                ' earlier run unchanged.
                If Len(ma(0).FileIn) > 0 Then
                    If FileHelpers.FileExists(ma(0).FileIn) Then
                        Dim errflag As Integer
                        ' errflag 1 (read failed) or 2 (empty name) aborts. A name without the
                        ' expected extension reads nothing and returns 0, so NumSpots keeps its
                        ' default and gApp.m becomes 0.
                        LoadFileRecord(ma(0), errflag)
                        If errflag <> 0 Then
                            Err.Description = ma(0).FileIn
                            Err.Raise(33000)
                        End If
                        gApp.m = ma(0).NumSpots
                        ' All three arrays are 1-based with slot 0 unused. Each spot starts
                        ' unassigned (0), and sort starts as the identity 1..m.
                        ReDim gApp.spotId(gApp.m)
                        ReDim gApp.sort(gApp.m)
                        ReDim gApp.M_Analysis_Level_Assign(gApp.m)
                        For j = 1 To gApp.m
                            gApp.sort(j) = j
                            gApp.spotId(j) = ma(0).Spot(j).Id
                            gApp.M_Analysis_Level_Assign(j) = 0
                        Next j
                        ' ResolveSpotMapping walks gApp.sort as a list sorted by id, so this call
                        ' has to leave sort ordering the spot indexes by spotId.
                        RankUtilities.OrderMixedStrings(1, ma(0).NumSpots, gApp.spotId, gApp.sort)
                    End If
                End If


            Case 2 'Read unselected annotation files and exclude their spots
                Dim ma(0) As MicroarrayFiles.SpotSet
                ' Slots 1 to 9 are annotation files; slot 0 is the default label handled in stage
                ' 4, and slot 10 is the map file used in stage 0.
                For i = 1 To 9
                    If gApp.ndx_annoMapping(i) > 0 Then
                        ' Only slots whose mapping switch is 0, meaning not selected, are read
                        ' here. Their spots are marked -1 so that the default label in stage 4
                        ' skips them.
                        If a_Programs(gApp.ndx_annoMapping(i)).asnVar(0) = 0 Then
                            Dim c(1) As String
                            ' Ids are uppercased so that they compare equal to the uppercased spot
                            ' ids in ResolveSpotMapping.
                            c(1) = UCase(Trim(a_Programs(gApp.ndx_annoMappingFiles(i)).asnVar(0)))
                            If Len(c(1)) > 0 Then
                                With ma(0)
                                    .Name = Trim(c(0))
                                    FormatHelpers.RemoveSpaces(c(1), StringTable2.GetText(313260))
                                    ' The cleaned text is split into .spotIdTable, the count is
                                    ' kept, and the table is sorted, because ResolveSpotMapping
                                    ' scans plain ids in step with gApp.sort.
                                    .NumSpots = LineParser.GetColumnCount(c(1), StringTable2.GetText(175664), .spotIdTable)
                                    RulerReport2.SortString(1, .NumSpots, .spotIdTable)
                                End With
                                ResolveSpotMapping(ma(0), gApp)


                                Dim k5 As Integer
                                ' The -1 mark holds unless stage 3 later gives the same spot a
                                ' label.
                                For k5 = 1 To ma(0).numMapped
                                    gRow = ma(0).idx2(k5)
                                    gApp.M_Analysis_Level_Assign(gRow) = -1
                                Next k5
                            End If
                        End If
                    End If
                Next
            Case 3 'Read every selected annotation file and assign its label
                ' maxNLabels counts labels in the order the slots are read, so label numbers are
                ' 1-based and dense: selecting slots 2 and 5 gives labels 1 and 2.
                gApp.maxNLabels = 0
                Dim ma(0) As MicroarrayFiles.SpotSet
                ' Ten entries hold at most nine file labels from this stage plus the one default
                ' label added in stage 4.
                ReDim gApp.LabelNames(10)
                ReDim gApp.LabelsOfAnnoFiles(10)
                For i = 1 To 9
                    If gApp.ndx_annoMapping(i) > 0 Then
                        ' Any non-zero switch selects the slot. A selected slot with empty file
                        ' text is skipped without error.
                        If a_Programs(gApp.ndx_annoMapping(i)).asnVar(0) Then
                            Dim c(1) As String
                            c(0) = Trim(a_Programs(gApp.ndx_annoLabel(i)).asnVar(0))
                            c(1) = UCase(Trim(a_Programs(gApp.ndx_annoMappingFiles(i)).asnVar(0)))
                            If Len(c(1)) > 0 Then
                                ' A selected file must have a label; otherwise the error message
                                ' names the slot number i.
                                If Len(c(0)) > 0 Then
                                    gApp.maxNLabels = gApp.maxNLabels + 1
                                    gApp.hasLabel = 1

                                    With ma(0)
                                        gApp.LabelsOfAnnoFiles(gApp.maxNLabels) = gApp.LabelVarNo(i)
                                        gApp.LabelNames(gApp.maxNLabels) = Trim(c(0))
                                        FormatHelpers.RemoveSpaces(c(1), StringTable2.GetText(313260))
                                        .NumSpots = LineParser.GetColumnCount(c(1), StringTable2.GetText(175664), .spotIdTable)
                                        RulerReport2.SortString(1, .NumSpots, .spotIdTable)
                                    End With

                                    ResolveSpotMapping(ma(0), gApp)
                                    Dim k5 As Integer
                                    For k5 = 1 To ma(0).numMapped
                                        gRow = ma(0).idx2(k5)
                                        ' Later slots overwrite earlier labels and any -1 from
                                        ' stage 2. A spot listed in several files therefore keeps
                                        ' the label of the highest selected slot.
                                        gApp.M_Analysis_Level_Assign(gRow) = gApp.maxNLabels
                                    Next k5
                                Else
                                    Err.Description = StringTable2.GetText(60663) & i & StringTable2.GetText(1021836)
                                    Err.Raise(33000)
                                End If
                            End If
                        End If
                    End If
                Next
            Case 4 'Check labels
                ' Slot 0 is the default label, given to every spot that no file labelled or
                ' excluded.
                gRow = 0
                If a_Programs(gApp.ndx_annoMapping(gRow)).asnVar(0) Then
                    Dim c(1) As String
                    c(0) = Trim(a_Programs(gApp.ndx_annoLabel(gRow)).asnVar(0))
                    If Len(c(0)) = 0 Then
                        ' An empty default label falls back to a fixed text from StringTable2.
                        c(0) = StringTable2.GetText(404010)
                    End If
                    ' This writes into LabelsOfAnnoFiles and LabelNames as sized by stage 3, so
                    ' stage 3 must run first. With nine file labels, the default becomes label 10,
                    ' the last slot.
                    gApp.maxNLabels = gApp.maxNLabels + 1
                    gApp.LabelsOfAnnoFiles(gApp.maxNLabels) = gApp.LabelVarNo(gRow)
                    gApp.LabelNames(gApp.maxNLabels) = Trim(c(0))

                    For k = 1 To gApp.m
                        If (gApp.M_Analysis_Level_Assign(k) = 0) Then
                            gApp.M_Analysis_Level_Assign(k) = gApp.maxNLabels
                            ' hasDefaultLabel is set only when at least one spot actually receives
                            ' the default.
                            gApp.hasDefaultLabel = 1
                        End If
                    Next k
                Else
                    ' Without a default label, unassigned spots are excluded just like the spots
                    ' from stage 2.
                    For k = 1 To gApp.m
                        If (gApp.M_Analysis_Level_Assign(k) = 0) Then
                            gApp.M_Analysis_Level_Assign(k) = -1
                        End If
                    Next k
                End If

                ' sort is rebuilt to list only active spots. From here on it is no longer in id
                ' order, and the scan in ResolveSpotMapping depends on that order.
                ReDim gApp.sort(gApp.m)
                ' we need to have the reverse assign
                gRow = 0

                ' Excluded spots go back to 0, so after this stage 0 means inactive; active spots
                ' are listed in index order. Example: m = 4 with assigns (1, -1, 0, 2) and no
                ' default. The 0 becomes -1 and then 0, giving sort(1..2) = (1, 4) and
                ' M_Analysis_Total_Active = 2.
                For idx = 1 To gApp.m
                    If (gApp.M_Analysis_Level_Assign(idx) = -1) Then
                        gApp.M_Analysis_Level_Assign(idx) = 0
                    End If
                    If (gApp.M_Analysis_Level_Assign(idx) > 0) Then
                        gRow = gRow + 1
                        gApp.sort(gRow) = idx
                    End If
                Next idx
                gApp.M_Analysis_Total_Active = gRow
            Case 5 'Storage options
                Dim rc, result As Integer
                Dim factors() As StatisticalTypes.FactorType
                ' Switch values are taken as absolute values, so any non-zero value turns saving
                ' on.
                gApp.saveResults = Math.Abs(a_Programs(gApp.ndx_save(0)).asnVar(0))
                If gApp.saveResults > 0 Then
                    gApp.saveCount = Math.Abs(a_Programs(gApp.ndx_save(2)).asnVar(0))
                    ' A zero count turns saving off for later code, but the column checks below
                    ' still run.
                    If gApp.saveCount <= 0 Then
                        gApp.saveResults = 0
                    End If
                    ' The option at ndx_save(1) names the results column. If it yields a factor,
                    ' its variable number is checked by ConfirmContinue and then against the last
                    ' data column, and a positive result from either check aborts.
                    ExportHelpers.InitFactors(a_Programs(gApp.ndx_save(1)).asnVar(0), 0, 0, rc, factors)
                    If rc > 0 Then
                        gApp.saveFactor = factors(1).Clone()
                        result = 0
                        RegressionModule.ConfirmContinue(gApp.saveFactor.Var.VarNo, gApp.saveCount, result)
                        If result > 0 Then
                            Err.Description = StringTable2.GetText(1021881)
                            Err.Raise(33000)
                        End If
                        RegressionModule.PromptOnMismatch(ExportHelpers.GetLastDataColumn(), gApp.saveFactor.Var.VarNo, gApp.saveCount, result)
                        If result > 0 Then
                            Err.Description = StringTable2.GetText(1021984)
                            Err.Raise(33000)
                        End If
                    ElseIf Len(Trim(a_Programs(113).asnVar(0))) < 1 Then
                        If Math.Abs(a_Programs(gApp.ndx_save(4)).asnVar(0)) > 0 Then
                            gApp.saveFactor.Var.VarNo = ExportHelpers.GetLastDataColumn() + 1
                        Else
                            gApp.saveFactor.Var.VarNo = ExportHelpers.GetLastDataColumn()
                        End If
                    Else
                        gApp.saveResults = 0
                        Err.Description = StringTable2.GetText(1022186)
                        Err.Raise(33000)
                    End If
                End If
                ' Ids follow the same pattern with one column and no ConfirmContinue check, and
                ' option 123 serves as the empty-text test.
                gApp.saveIds = Math.Abs(a_Programs(gApp.ndx_save(4)).asnVar(0))
                If gApp.saveIds > 0 Then
                    ExportHelpers.InitFactors(a_Programs(gApp.ndx_save(3)).asnVar(0), 0, 0, rc, factors)
                    If rc > 0 Then
                        gApp.idFactor = factors(1).Clone()
                        result = 0
                        RegressionModule.PromptOnMismatch(ExportHelpers.GetLastDataColumn(), gApp.idFactor.Var.VarNo, 1, result)
                        If result > 0 Then
                            Err.Description = StringTable2.GetText(1022330)
                            Err.Raise(33000)
                        End If
                    ElseIf Len(Trim(a_Programs(123).asnVar(0))) < 1 Then
                        gApp.idFactor.Var.VarNo = ExportHelpers.GetLastDataColumn()
                    Else
                        gApp.saveIds = 0
                        Err.Description = StringTable2.GetText(1022494)
                        Err.Raise(33000)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Fills spots.idx2(1..numMapped) with the distinct gApp spot indexes matched by
    ''' spots.spotIdTable, which must be sorted and uppercased. An id starting with the wildcard
    ''' text matches every spot, an id with the wildcard later matches by the prefix before it, and
    ''' any other id must match a spot id. gApp.sort must list the spots in id order, as stage 1
    ''' leaves it.
    ''' </summary>
    Public Sub ResolveSpotMapping(ByRef spots As MicroarrayFiles.SpotSet, ByRef gApp As TestResultTypes.DataSourceItem)
        Dim order() As Integer
        Dim plainIds() As String
        Dim id As String
        Dim cmp, hasWildcardAll As Integer
        Dim unique() As Integer
        Dim r, found, pos, p, q, nextP, gIdx, capacity, numPlain, numPrefix, b As Integer
        ' Each id goes to exactly one of the two lists, so NumSpots entries bound both.
        Dim prefixes(spots.NumSpots) As String
        ReDim plainIds(spots.NumSpots)
        capacity = 5
        ' idx2 starts small, and EnsureCapacity is called before each store into it.
        ReDim spots.idx2(capacity)
        numPrefix = 0
        numPlain = 0
        hasWildcardAll = 0
        For r = 1 To spots.NumSpots
            id = spots.spotIdTable(r)
            ' A leading wildcard means every spot matches, so the classification stops at once and
            ' the two lists are ignored.
            If Left(id, 1) = StringTable2.GetText(181313) Then
                hasWildcardAll = 1
                Exit For
            End If
            ' pos becomes the prefix length: the wildcard at character 4 gives a 3-character
            ' prefix. When the wildcard is absent, InStr returns 0, pos becomes -1 and the id
            ' counts as plain.
            pos = InStr(id, StringTable2.GetText(181313))
            pos = pos - 1
            If pos > 0 Then
                numPrefix = numPrefix + 1
                prefixes(numPrefix) = Left(id, pos)
            Else
                numPlain = numPlain + 1
                plainIds(numPlain) = id
            End If
        Next r
        If hasWildcardAll = 0 Then
            p = 1
            spots.numMapped = 0
            ' With no spots, gApp.sort has nothing to read, so the plain pass is skipped.
            If gApp.m < 1 Then numPlain = 0
            ' This is a merge walk: the plain ids are sorted, so p carries over from one id to the
            ' next instead of restarting at 1.
            For r = 1 To numPlain
                found = 0
                Do
                    gIdx = gApp.sort(p)
                    cmp = StatisticsFunctions.CompareText(UCase(plainIds(r)), UCase(gApp.spotId(gIdx)))
                    ' Code 3 moves to the next sorted spot. Running past the last spot ends the
                    ' whole plain pass and leaves the remaining plain ids unmatched.
                    If cmp = 3 Then
                        p = p + 1
                        If p > gApp.m Then
                            Exit For
                        End If
                    ElseIf cmp = 1 Then
                        p = p - 1
                        If p = 0 Then
                            p = 1
                        End If
                        found = 1
                    Else
                        spots.numMapped = spots.numMapped + 1
                        FactorSelection.EnsureCapacity(spots.numMapped, 0, capacity, 1000, spots.idx2)
                        spots.idx2(spots.numMapped) = gApp.sort(p)
                        found = 1
                        nextP = p + 1
                        For q = nextP To gApp.m
                            gIdx = gApp.sort(q)
                            cmp = StatisticsFunctions.CompareText(plainIds(r), UCase(gApp.spotId(gIdx)))
                            If cmp <> 2 Then
                                Exit For
                            End If
                            spots.numMapped = spots.numMapped + 1
                            FactorSelection.EnsureCapacity(spots.numMapped, 0, capacity, 1000, spots.idx2)
                            spots.idx2(spots.numMapped) = gApp.sort(q)
                            p = q
                        Next q
                    End If
                Loop While found = 0
            Next r

            ' Each prefix scans the sorted spots from the start: code 2 records the spot, code 1
            ' ends the scan, and other codes move on.
            For b = 1 To numPrefix
                id = prefixes(b)
                For p = 1 To gApp.m
                    gIdx = gApp.sort(p)
                    cmp = StatisticsFunctions.ComparePrefix(id, gApp.spotId(gIdx))
                    If cmp = 2 Then
                        spots.numMapped = spots.numMapped + 1
                        FactorSelection.EnsureCapacity(spots.numMapped, 0, capacity, 1000, spots.idx2)
                        spots.idx2(spots.numMapped) = gApp.sort(p)
                    ElseIf cmp = 1 Then
                        Exit For
                    End If
                Next p
            Next b

            ' The plain and prefix passes can record a spot more than once, so duplicates are
            ' removed here. A value is kept only when it differs from the previous one in the
            ' order SortIndices gives, which needs equal values to sit together. Example: idx2 =
            ' (4, 2, 4, 7) with an ascending order gives (2, 4, 7) and numMapped = 3.
            If spots.numMapped > 1 Then
                RankUtilities.SortIndices(0, spots.numMapped, spots.idx2, order)
                ReDim unique(spots.numMapped)
                r = 1
                unique(r) = spots.idx2(order(r))
                For p = 2 To spots.numMapped
                    If spots.idx2(order(p)) <> spots.idx2(order(p - 1)) Then
                        r = r + 1
                        unique(r) = spots.idx2(order(p))
                    End If
                Next p
                spots.numMapped = r
                For p = 1 To spots.numMapped
                    spots.idx2(p) = unique(p)
                Next p
                ' Trims idx2 to exactly numMapped entries after slot 0.
                ReDim Preserve spots.idx2(spots.numMapped)
            End If
        Else
            ' Wildcard-all maps every spot, in gApp.sort order.
            spots.numMapped = gApp.m
            ReDim spots.idx2(spots.numMapped)
            For p = 1 To gApp.m
                spots.idx2(p) = gApp.sort(p)
            Next p
        End If
    End Sub

    ''' <summary>
    ''' errflag is 0 on success or when nothing was read, 1 when opening or reading failed, and 2
    ''' for an empty file name.
    ''' </summary>
    Public Sub LoadFileRecord(ByRef ma As MicroarrayFiles.MAFileType, ByRef errflag As Integer)
        errflag = 0
        If Len(ma.FileIn) = 0 Then
            errflag = 2
            Exit Sub
        End If
        Dim fileName As String
        Dim fileNum As Integer
        fileName = PathHelpers.NormalizePathPrefix(0, ma.FileIn)
        ' Only names ending in one 4-character extension, compared in upper case, are read. Any
        ' other name returns with errflag 0 and ma unchanged.
        If Right(UCase(fileName), 4) = StringTable2.GetText(1021120) Then
            Try
                fileNum = FreeFile()
                FileOpen(fileNum, fileName, OpenMode.Binary)
                ' FileGet fills the whole ma structure from the start of the file in binary mode.
                FileGet(fileNum, ma)
            Catch ex As Exception
                errflag = 1
            End Try
            ' The close is outside the Try, so it also runs after a failed read.
            FileClose(fileNum)
        End If
    End Sub

    ''' <summary>
    ''' Runs the same stages as ApplyStage but takes no iOption. Only stage 5 differs: option text
    ''' that yields no save or id factor always raises an error, with no fallback to the last data
    ''' column.
    ''' </summary>
    Public Sub ApplyStageAlternate(ByRef iRow As Integer, ByRef gApp As TestResultTypes.DataSourceItem, ByRef a_Programs() As PlotData.VariableInfo)

        Dim i, j, k, idx, gRow As Integer
        Select Case iRow
            Case 0 'Init Default Options
                Dim rc As Integer
                ExportHelpers.InitFactors(a_Programs(gApp.ndx_annoLabel(10)).asnVar(0), 0, 0, rc, gApp.mapFactors)
                If (rc < 1) Then
                    Err.Description = StringTable2.GetText(1021741)
                    Err.Raise(33000)
                End If
                gApp.mapFactors(1).Var.InternalType = _InternalType.Text

                If gApp.ndx_alpha > 0 Then
                    gApp.alpha = Math.Abs(a_Programs(gApp.ndx_alpha).asnVar(0))
                    If gApp.alpha < 1.0E-100 Then
                        gApp.alpha = 1.0E-100
                    End If
                    If gApp.alpha > 1.0 Then
                        gApp.alpha = 1.0
                    End If
                End If

                If gApp.ndx_fdr > 0 Then
                    gApp.fdr = a_Programs(gApp.ndx_fdr).asnVar(0)
                End If


                If gApp.ndx_alg_burtet > 0 Then
                    gApp.alg_burtet = a_Programs(gApp.ndx_alg_burtet).asnVar(0)
                End If
                If gApp.ndx_alg_remove_correlated > 0 Then
                    gApp.alg_remove_correlated = a_Programs(gApp.ndx_alg_remove_correlated).asnVar(0)
                End If
                If gApp.ndx_alg_auto_remove_correlated > 0 Then
                    gApp.alg_auto_remove_correlated = a_Programs(gApp.ndx_alg_auto_remove_correlated).asnVar(0)
                End If

            Case 1 'Read map file if it exists
                Dim ma(0) As MicroarrayFiles.MAFileType
                gApp.mapFactors(1).Var.Row = 1
                gApp.mapFactors(1).Var.InternalType = _InternalType.Text
                ma(0).FileIn = ExportHelpers.GetRowValue(gApp.mapFactors(1).Var)
                If Len(ma(0).FileIn) > 0 Then
                    If FileHelpers.FileExists(ma(0).FileIn) Then
                        Dim errflag As Integer
                        LoadFileRecord(ma(0), errflag)
                        If errflag <> 0 Then
                            Err.Description = ma(0).FileIn
                            Err.Raise(33000)
                        End If
                        gApp.m = ma(0).NumSpots
                        ReDim gApp.spotId(gApp.m)
                        ReDim gApp.sort(gApp.m)
                        ReDim gApp.M_Analysis_Level_Assign(gApp.m)
                        For j = 1 To gApp.m
                            gApp.sort(j) = j
                            gApp.spotId(j) = ma(0).Spot(j).Id
                            gApp.M_Analysis_Level_Assign(j) = 0
                        Next j
                        RankUtilities.OrderMixedStrings(1, ma(0).NumSpots, gApp.spotId, gApp.sort)
                    End If
                End If


            Case 2 'Read unselected annotation files and exclude their spots
                Dim ma(0) As MicroarrayFiles.SpotSet
                For i = 1 To 9
                    If gApp.ndx_annoMapping(i) > 0 Then
                        If a_Programs(gApp.ndx_annoMapping(i)).asnVar(0) = 0 Then
                            Dim c(1) As String
                            c(1) = UCase(Trim(a_Programs(gApp.ndx_annoMappingFiles(i)).asnVar(0)))
                            If Len(c(1)) > 0 Then
                                With ma(0)
                                    .Name = Trim(c(0))
                                    FormatHelpers.RemoveSpaces(c(1), StringTable2.GetText(313260))
                                    .NumSpots = LineParser.GetColumnCount(c(1), StringTable2.GetText(175664), .spotIdTable)
                                    RulerReport2.SortString(1, .NumSpots, .spotIdTable)
                                End With
                                ResolveSpotMapping(ma(0), gApp)


                                Dim k5 As Integer
                                For k5 = 1 To ma(0).numMapped
                                    gRow = ma(0).idx2(k5)
                                    gApp.M_Analysis_Level_Assign(gRow) = -1
                                Next k5
                            End If
                        End If
                    End If
                Next
            Case 3 'Read every selected annotation file and assign its label
                gApp.maxNLabels = 0
                Dim ma(0) As MicroarrayFiles.SpotSet
                ReDim gApp.LabelNames(10)
                ReDim gApp.LabelsOfAnnoFiles(10)
                For i = 1 To 9
                    If gApp.ndx_annoMapping(i) > 0 Then
                        If a_Programs(gApp.ndx_annoMapping(i)).asnVar(0) Then
                            Dim c(1) As String
                            c(0) = Trim(a_Programs(gApp.ndx_annoLabel(i)).asnVar(0))
                            c(1) = UCase(Trim(a_Programs(gApp.ndx_annoMappingFiles(i)).asnVar(0)))
                            If Len(c(1)) > 0 Then
                                If Len(c(0)) > 0 Then
                                    gApp.maxNLabels = gApp.maxNLabels + 1
                                    gApp.hasLabel = 1

                                    With ma(0)
                                        gApp.LabelsOfAnnoFiles(gApp.maxNLabels) = gApp.LabelVarNo(i)
                                        gApp.LabelNames(gApp.maxNLabels) = Trim(c(0))
                                        FormatHelpers.RemoveSpaces(c(1), StringTable2.GetText(313260))
                                        .NumSpots = LineParser.GetColumnCount(c(1), StringTable2.GetText(175664), .spotIdTable)
                                        RulerReport2.SortString(1, .NumSpots, .spotIdTable)
                                    End With

                                    ResolveSpotMapping(ma(0), gApp)
                                    Dim k5 As Integer
                                    For k5 = 1 To ma(0).numMapped
                                        gRow = ma(0).idx2(k5)
                                        gApp.M_Analysis_Level_Assign(gRow) = gApp.maxNLabels
                                    Next k5
                                Else
                                    Err.Description = StringTable2.GetText(60663) & i & StringTable2.GetText(1021836)
                                    Err.Raise(33000)
                                End If
                            End If
                        End If
                    End If
                Next
            Case 4 'Check labels
                gRow = 0
                If a_Programs(gApp.ndx_annoMapping(gRow)).asnVar(0) Then
                    Dim c(1) As String
                    c(0) = Trim(a_Programs(gApp.ndx_annoLabel(gRow)).asnVar(0))
                    If Len(c(0)) = 0 Then
                        c(0) = StringTable2.GetText(404010)
                    End If
                    gApp.maxNLabels = gApp.maxNLabels + 1
                    gApp.LabelsOfAnnoFiles(gApp.maxNLabels) = gApp.LabelVarNo(gRow)
                    gApp.LabelNames(gApp.maxNLabels) = Trim(c(0))

                    For k = 1 To gApp.m
                        If (gApp.M_Analysis_Level_Assign(k) = 0) Then
                            gApp.M_Analysis_Level_Assign(k) = gApp.maxNLabels
                            gApp.hasDefaultLabel = 1
                        End If
                    Next k
                Else
                    For k = 1 To gApp.m
                        If (gApp.M_Analysis_Level_Assign(k) = 0) Then
                            gApp.M_Analysis_Level_Assign(k) = -1
                        End If
                    Next k
                End If

                ReDim gApp.sort(gApp.m)
                ' we need to have the reverse assign
                gRow = 0

                For idx = 1 To gApp.m
                    If (gApp.M_Analysis_Level_Assign(idx) = -1) Then
                        gApp.M_Analysis_Level_Assign(idx) = 0
                    End If
                    If (gApp.M_Analysis_Level_Assign(idx) > 0) Then
                        gRow = gRow + 1
                        gApp.sort(gRow) = idx
                    End If
                Next idx
                gApp.M_Analysis_Total_Active = gRow
            Case 5 'Storage options
                Dim rc, result As Integer
                Dim factors() As StatisticalTypes.FactorType
                gApp.saveResults = Math.Abs(a_Programs(gApp.ndx_save(0)).asnVar(0))
                If gApp.saveResults > 0 Then
                    gApp.saveCount = Math.Abs(a_Programs(gApp.ndx_save(2)).asnVar(0))
                    If gApp.saveCount <= 0 Then
                        gApp.saveResults = 0
                    End If
                    ExportHelpers.InitFactors(a_Programs(gApp.ndx_save(1)).asnVar(0), 0, 0, rc, factors)
                    If rc > 0 Then
                        gApp.saveFactor = factors(1).Clone()
                        result = 0
                        RegressionModule.ConfirmContinue(gApp.saveFactor.Var.VarNo, gApp.saveCount, result)
                        If result > 0 Then
                            Err.Description = StringTable2.GetText(1021881)
                            Err.Raise(33000)
                        End If
                        RegressionModule.PromptOnMismatch(ExportHelpers.GetLastDataColumn(), gApp.saveFactor.Var.VarNo, gApp.saveCount, result)
                        If result > 0 Then
                            Err.Description = StringTable2.GetText(1021984)
                            Err.Raise(33000)
                        End If
                    Else
                        ' No default column is chosen here: saving is turned off and the stage
                        ' aborts.
                        gApp.saveResults = 0
                        Err.Description = StringTable2.GetText(1022186)
                        Err.Raise(33000)
                    End If
                End If
                gApp.saveIds = Math.Abs(a_Programs(gApp.ndx_save(4)).asnVar(0))
                If gApp.saveIds > 0 Then
                    ExportHelpers.InitFactors(a_Programs(gApp.ndx_save(3)).asnVar(0), 0, 0, rc, factors)
                    If rc > 0 Then
                        gApp.idFactor = factors(1).Clone()
                        result = 0
                        RegressionModule.PromptOnMismatch(ExportHelpers.GetLastDataColumn(), gApp.idFactor.Var.VarNo, 1, result)
                        If result > 0 Then
                            Err.Description = StringTable2.GetText(1022330)
                            Err.Raise(33000)
                        End If
                    Else
                        ' As with results, ids get no default column, and saving ids is switched
                        ' off before the error.
                        gApp.saveIds = 0
                        Err.Description = StringTable2.GetText(1022494)
                        Err.Raise(33000)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Adjusts a_Pval(1..a_m) into a_Adjusted. a_Method 1 means Bonferroni, 2 means
    ''' Benjamini-Hochberg, and any other value copies the p-values unchanged. a_Adjusted is
    ''' reallocated, so anything it held before is lost.
    ''' </summary>
    Public Sub AdjustPValues(ByRef a_m As Integer, ByRef a_Method As Integer, ByRef a_Pval() As Double, ByRef a_Adjusted() As Double, ByRef app As BRAVATRO.PanelFrm)
        ' a_Adjusted is 1-based like a_Pval; slot 0 stays 0.
        ReDim a_Adjusted(a_m)
        Dim i As Integer
        Select Case a_Method
            Case 1 ' Bonferroni
                For i = 1 To a_m
                    ' Every 1000th value calls AppHelpers.Tick and appends the count to the
                    ' panel's notes, so long runs show progress.
                    If (i Mod 1000) = 0 Then
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(app.RichTextBox_Notes, StringTable2.GetText(1022603) & i)
                    End If
                    ' Multiplies by the number of tests and caps at 1: with a_m = 200, 0.004
                    ' becomes 0.8 and 0.01 becomes 1.
                    a_Adjusted(i) = a_m * a_Pval(i)
                    If (a_Adjusted(i) > 1) Then
                        a_Adjusted(i) = 1
                    End If
                Next i
            Case 2 ' Benjamini-Hochberg
                Dim k As Integer
                Dim tmp, tmpP As Double
                Dim i2(a_m) As Integer
                Dim p(a_m) As Double
                ReDim a_Adjusted(a_m)
                ' i2 receives the indexes that order a_Pval, and p(i) becomes the i-th value in
                ' that order. The adjustment below assumes that order is ascending.
                RankUtilities.SortIndices2(a_m, a_Pval, i2)
                For i = 1 To a_m
                    p(i) = a_Pval(i2(i))
                Next i
                For i = 1 To a_m
                    If (i Mod 1000) = 0 Then
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(app.RichTextBox_Notes, StringTable2.GetText(1022603) & i)
                    End If
                    ' tmpP starts at 1, which caps the result, and keeps the minimum of p(k) * a_m
                    ' / k over ranks k from i to a_m. With a_m = 3 and sorted p = (0.01, 0.02,
                    ' 0.04), the ratios are 0.03, 0.03 and 0.04, giving 0.03, 0.03 and 0.04. The
                    ' inner loop makes a_m(a_m+1)/2 steps in all.
                    tmpP = 1
                    For k = i To a_m
                        tmp = p(k) * a_m / k
                        If (tmp < tmpP) Then
                            tmpP = tmp
                        End If
                    Next k
                    ' The value is stored at the p-value's original position, so a_Adjusted lines
                    ' up with a_Pval.
                    a_Adjusted(i2(i)) = tmpP
                Next i
            Case Else
                For i = 1 To a_m
                    If (i Mod 1000) = 0 Then
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(app.RichTextBox_Notes, StringTable2.GetText(1022603) & i)
                    End If
                    a_Adjusted(i) = a_Pval(i)
                Next i
        End Select
    End Sub

    ''' <summary>
    ''' Readies a data file's record (LoadFileRecord) to be read spot by spot: Spot holds NumSpots
    ''' spots (slot 0 unused), and a spot without a value (no X, or X(0) not a number) takes the
    ''' missing mark -1.7E+308 in X(0).
    ''' </summary>
    Public Sub ProcessRecord(ByRef ma As MicroarrayFiles.MAFileType)
        ' A negative count becomes 0, so the loop does nothing and Spot is at least a one-slot
        ' array.
        If ma.NumSpots < 0 Then ma.NumSpots = 0
        If ma.Spot Is Nothing Then
            ReDim ma.Spot(ma.NumSpots)
        ElseIf ma.Spot.GetUpperBound(0) < ma.NumSpots Then
            ReDim Preserve ma.Spot(ma.NumSpots)
        End If
        For j As Integer = 1 To ma.NumSpots
            With ma.Spot(j)
                ' Only X(0) is checked or set; any other X entries are left untouched.
                If .X Is Nothing OrElse .X.Length = 0 Then
                    ReDim .X(0)
                    .X(0) = -1.7E+308
                ElseIf Double.IsNaN(.X(0)) Then
                    .X(0) = -1.7E+308
                End If
            End With
        Next j
    End Sub

End Module
End Namespace
