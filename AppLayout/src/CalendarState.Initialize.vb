' Fills shared module-level state with starting values: fixed sizes, a scale factor, a table of
' powers of ten and two label arrays read from the same string-table entries. It then runs the
' table loaders and allocates the normality-test storage once, guarded by a flag. Every result
' goes into SharedState, so Initialize must run before code that reads those fields. LabelsA and
' LabelsB are indexed without being allocated here, so each must already hold at least 17
' elements.
Partial Module CalendarState

    Public Enum Kind
        ''' <summary>
        ''' Default is pinned to 0, so Alternate and Custom take 1 and 2.
        ''' </summary>
        [Default] = 0
        Alternate
        Custom
    End Enum

    Public Sub Initialize()
        SharedState.Dimension2 = 8
        SharedState.ScaleFactor = 0.072
        SharedState.RowCount = 3
        SharedState.Dimension = 10
        ' The upper bound 10 gives 11 slots, indices 0 to 10, which is exactly what the loop below
        ' fills while Dimension stays at 10.
        SharedState.ValueSeries = New Double(10) {}
        For i As Integer = 0 To SharedState.Dimension
            ' Each slot holds 10 raised to its index, for example ValueSeries(3) = 1000.
            SharedState.ValueSeries(i) = Math.Pow(10, i)
        Next
        SharedState.LabelsA(0) = StringTable.Lookup(302061)
        SharedState.LabelsA(1) = StringTable.Lookup(302086)
        SharedState.LabelsA(2) = StringTable.Lookup(302115)
        SharedState.LabelsA(3) = StringTable.Lookup(302146)
        SharedState.LabelsA(4) = StringTable.Lookup(302179)
        SharedState.LabelsA(5) = StringTable.Lookup(302214)
        SharedState.LabelsA(6) = StringTable.Lookup(302251)
        SharedState.LabelsA(7) = StringTable.Lookup(302290)
        SharedState.LabelsA(8) = StringTable.Lookup(302331)
        SharedState.LabelsA(9) = StringTable.Lookup(302374)
        SharedState.LabelsA(10) = StringTable.Lookup(302419)
        SharedState.LabelsA(11) = StringTable.Lookup(302466)
        SharedState.LabelsA(12) = StringTable.Lookup(302515)
        SharedState.LabelsA(13) = StringTable.Lookup(302566)
        SharedState.LabelsA(14) = StringTable.Lookup(302619)
        SharedState.LabelsA(15) = StringTable.Lookup(302674)
        SharedState.LabelsA(16) = StringTable.Lookup(302731)
        ' LabelsB receives the same entries in the same order, so both arrays start out identical.
        SharedState.LabelsB(0) = StringTable.Lookup(302061)
        SharedState.LabelsB(1) = StringTable.Lookup(302086)
        SharedState.LabelsB(2) = StringTable.Lookup(302115)
        SharedState.LabelsB(3) = StringTable.Lookup(302146)
        SharedState.LabelsB(4) = StringTable.Lookup(302179)
        SharedState.LabelsB(5) = StringTable.Lookup(302214)
        SharedState.LabelsB(6) = StringTable.Lookup(302251)
        SharedState.LabelsB(7) = StringTable.Lookup(302290)
        SharedState.LabelsB(8) = StringTable.Lookup(302331)
        SharedState.LabelsB(9) = StringTable.Lookup(302374)
        SharedState.LabelsB(10) = StringTable.Lookup(302419)
        SharedState.LabelsB(11) = StringTable.Lookup(302466)
        SharedState.LabelsB(12) = StringTable.Lookup(302515)
        SharedState.LabelsB(13) = StringTable.Lookup(302566)
        SharedState.LabelsB(14) = StringTable.Lookup(302619)
        SharedState.LabelsB(15) = StringTable.Lookup(302674)
        SharedState.LabelsB(16) = StringTable.Lookup(302731)
        TableLoader.LoadTables()
        TableLoader.LoadTestTables()
        ' The flag makes repeat calls keep the existing test array instead of replacing it.
        If SharedState.IsInitialized = 0 Then 'Normality Tests
            SharedState.NormalityTests = New PassTypes.NormalityTestType(0) {}
            SharedState.IsInitialized = 1
            SharedState.NormalityTests(0).NumTests = 8
            ' ReDim takes an upper bound, so NumTests = 8 gives NTest nine elements, indices 0 to
            ' 8.
            ReDim SharedState.NormalityTests(0).NTest(SharedState.NormalityTests(0).NumTests)
        End If
    End Sub
End Module
