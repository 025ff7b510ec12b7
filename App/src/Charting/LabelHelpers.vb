' Keeps value-label lists in the active chart form's workbook state and turns a raw value into its
' display label. AddValueLabelList adds one list to that state. LookupValueLabel reads the
' variable's label spec and searches one of three sources: inline name/value pairs (split by
' ParseLabelPairs), a label list stored in the workbook, or a two-column text file. The shell32
' FindExecutableA function is also declared here for callers.
Namespace Charting
Partial Module LabelHelpers

    ' =============================================================================================================
    '            Declare library functions needed 
    '   See http://msdn.microsoft.com/library/default.asp?url=/library/en-us/winbase/winbase/winexec.asp
    ' -------------------------------------------------------------------------------------------------------------

	Public Declare Function FindExecutableA Lib "shell32.dll" (ByVal p0 As String, ByVal p1 As String, ByVal p2 As System.Text.StringBuilder) As Integer

    ' =============================================================================================================
    '         Add Value Label
    ' -------------------------------------------------------------------------------------------------------------

    Public Sub AddValueLabelList(Optional ByVal sLabelName As String = "")

        ' The label lists are 1-based and LabelCount is the highest used index, e.g. a count of 2
        ' becomes 3 and the array is resized to 0..3. Preserve keeps the existing lists.
        With AppContext.ChartFormFactory.ActiveForm()
            .WorkbookState.LabelCount = .WorkbookState.LabelCount + 1
            ReDim Preserve .WorkbookState.LabelLists(.WorkbookState.LabelCount)
        End With
        ' This fetches the active form again, so the new slot belongs to the form just resized
        ' only while the active form stays the same between the two calls.
        With AppContext.ChartFormFactory.ActiveForm().WorkbookState.LabelLists(AppContext.ChartFormFactory.ActiveForm().WorkbookState.LabelCount)
            ' With no name given, a generated name from NextValueLabelName is used instead.
            If (sLabelName <> "") Then
                .Name = sLabelName
            Else
                .Name = NextValueLabelName()
            End If
        End With

    End Sub

    ' =============================================================================================================
    '         Extract the value / label pairs from a parameter list.
    ' -------------------------------------------------------------------------------------------------------------

    Friend Function ParseLabelPairs(ByVal Param As String, ByRef VarNames() As String, ByRef VarValues() As String) As Integer

        ' The pair list is split into pairs, and each pair into a name and a value. The arrays are
        ' filled from index 1, slot 0 stays unused, and the return value is the number of pairs
        ' kept.
        Dim FullPair() As String, NumFullPairs As Integer, RowIdx As Integer
        Dim IntExtPair() As String, NumPairs As Integer
        Dim Iter As Integer

        ReDim FullPair(0)
        ReDim IntExtPair(0)

        ' The text goes through ReplaceUnquotedOperators with an empty replacement, then four
        ' text-table substitutions, so that the splits below see uniform separators.
        Param = ExportHelpers.ReplaceUnquotedOperators(Param, "")
        Param = Replace(Param, StringTable2.GetText(519041), StringTable2.GetText(180519))
        Param = Replace(Param, StringTable2.GetText(402304), StringTable2.GetText(180016))
        Param = Replace(Param, StringTable2.GetText(313064), StringTable2.GetText(37187))
        Param = Replace(Param, StringTable2.GetText(175692), StringTable2.GetText(36886))

        ' The pieces are read from index 1 up to the returned count, as the loop below does.
        NumFullPairs = LineParser.GetColumnCount(Param, StringTable2.GetText(185261), FullPair)

        ' The arrays are sized for the worst case where every piece is kept; they are trimmed to
        ' the kept count after the loop.
        ReDim VarNames(NumFullPairs)
        ReDim VarValues(NumFullPairs)
        RowIdx = 0
        For Iter = 1 To NumFullPairs
            ' A piece that does not split into exactly two parts is skipped.
            NumPairs = LineParser.GetColumnCount(FullPair(Iter), StringTable2.GetText(517396), IntExtPair)
            If (NumPairs = 2) Then
                For i = 1 To 2
                    ' A leading marker character is removed, and a trailing one only when a
                    ' leading one was present. A part with the marker only at its end keeps it.
                    If (Left$(IntExtPair(i), 1) = StringTable2.GetText(175864)) Then
                        IntExtPair(i) = Right$(IntExtPair(i), Len(IntExtPair(i)) - 1)
                        If (Right$(IntExtPair(i), 1) = StringTable2.GetText(175864)) Then
                            IntExtPair(i) = Left$(IntExtPair(i), Len(IntExtPair(i)) - 1)
                        End If
                    End If
                Next i
                ' Pairs with an empty name or value are dropped, so RowIdx counts kept pairs only,
                ' e.g. three pieces with one empty value return 2.
                If Not (IntExtPair(1) = "") And Not (IntExtPair(2) = "") Then
                    RowIdx = RowIdx + 1
                    VarNames(RowIdx) = IntExtPair(1)
                    VarValues(RowIdx) = IntExtPair(2)
                End If
            End If
        Next Iter

        ' With no pair kept, both arrays shrink to slot 0 alone and the function returns 0.
        ReDim Preserve VarNames(RowIdx)
        ReDim Preserve VarValues(RowIdx)
        ParseLabelPairs = RowIdx

    End Function
    ' =============================================================================================================
    '            Given a value, locate the corresponding value label (if it exists)
    ' -------------------------------------------------------------------------------------------------------------

    Public Function LookupValueLabel(ByRef vVal As Object, ByRef VarFactor As StatisticalTypes.FactorType) As Object
        Dim IntExtVarValues(0) As String, VLNo As Integer
        Dim IntExtValueLabels(0) As String
        Dim DoType As ImportSettings.LabelSource

        ' The value as text is the key compared against each source. Strings are used as they are
        ' and other types go through Format.
        If (VarType(vVal) = VariantType.String) Then
            LookupValueLabel = vVal
        Else
            LookupValueLabel = Format(vVal)
        End If

        Dim sRecord As ImportSettings.VarInfoType, ValueLabel As String
        Dim Value As ValueModule.ValueType
        Value.InternalType = BRAVATRO.Enums._InternalType.Text
        ' The variable's info record is read by the factor's variable number. ParseLabelSpec then
        ' picks the label source and returns the spec text in ValueLabel.
        ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.Row2, VarFactor.Var.VarNo, sRecord)
        DoType = AppContext.ChartFormFactory.ValueLabels().ParseLabelSpec(sRecord.ValueLabel, ValueLabel)
        Select Case DoType

            ' -----------------------------------------------------------------------------------------------------
            '   VALUES / VALUE LABELS
            ' -----------------------------------------------------------------------------------------------------
            Case ImportSettings.LabelSource.NamedList
                Dim Iter As Integer
                ' For an inline spec the pairs are parsed on every call. The first value equal
                ' under the variable's data type wins.
                VLNo = ParseLabelPairs(ValueLabel, IntExtVarValues, IntExtValueLabels)
                For Iter = 1 To VLNo
                    If StatisticsFunctions.AreVariantsEqual(VarFactor.Var.DataType, LookupValueLabel, IntExtVarValues(Iter)) Then
                        LookupValueLabel = IntExtValueLabels(Iter)
                        Exit Function
                    End If
                Next

                ' -----------------------------------------------------------------------------------------------------
            Case ImportSettings.LabelSource.ListColumn
                Dim Iter As Integer, Iter2 As Integer
                With AppContext.ChartFormFactory.ActiveForm()
                    ' List names are matched case-insensitively. If more lists share the name,
                    ' later ones are still searched when an earlier one holds no equal value.
                    For Iter = 1 To .WorkbookState.LabelCount
                        If UCase$(ValueLabel) = UCase$(.WorkbookState.LabelLists(Iter).Name) Then
                            For Iter2 = 1 To .WorkbookState.LabelLists(Iter).NumValueLabels
                                If (StatisticsFunctions.AreVariantsEqual(VarFactor.Var.DataType, LookupValueLabel, .WorkbookState.LabelLists(Iter).Values(Iter2))) Then
                                    LookupValueLabel = .WorkbookState.LabelLists(Iter).Labels(Iter2)
                                    Exit Function
                                End If
                            Next
                        End If
                    Next
                End With

            Case ImportSettings.LabelSource.FileSource
                Dim OpFldV1 As String, SlotV1 As String(), NumSlotsV1 As Integer
                Dim OpFldV2 As String
                Dim FName As String

                ' With an empty spec the file search is skipped and the result is an empty string.
                If ValueLabel <> "" Then
                    FileHelpers.SplitPath(ValueLabel, OpFldV1, OpFldV2)
                    ' With an empty first field, the file is looked up in the report layout
                    ' directory, or in the application directory when that is not set; a name
                    ' with its folder is read as it stands.
                    If (OpFldV1 = "") Then
                        If (ReportSettings.ReportLayout.Directory <> "") Then
                            FName = ReportSettings.ReportLayout.Directory & StringTable2.GetText(148695) & OpFldV2
                        Else
                            FName = ReportSettings.msAppDir & StringTable2.GetText(148695) & OpFldV2
                        End If
                    Else
                        FName = ValueLabel
                    End If

                    Dim Delimiter As String, TestVar As String
                    Dim FileStream As DataFile
                    ' Each file line must split into exactly two columns on this delimiter. The
                    ' first column is trimmed before it is compared.
                    Delimiter = StringTable2.GetText(171779)
                    FileStream = New DataFile
                    ' If the file cannot be opened, no lines are read and the function falls
                    ' through to the empty result.
                    If (FileStream.Open(FileHelpers.StorageFormat.Text, FName, True)) Then
                        Do While (Not FileStream.EndOfFile())
                            TestVar = FileStream.GetNextLine()
                            NumSlotsV1 = LineParser.GetColumnCount(TestVar, Delimiter, SlotV1)
                            If (NumSlotsV1 = 2) Then
                                SlotV1(1) = LineParser.TrimValue(SlotV1(1))
                                If (StatisticsFunctions.AreVariantsEqual(VarFactor.Var.DataType, LookupValueLabel, SlotV1(1))) Then
                                    SlotV1(2) = LineParser.TrimValue(SlotV1(2))
                                    ' A matching line with an empty label is passed over and the
                                    ' search goes on. The file is closed before the early return.
                                    If (Len(SlotV1(2)) > 0) Then
                                        FileStream.Close()
                                        LookupValueLabel = SlotV1(2)
                                        Exit Function
                                    End If
                                End If
                            End If
                        Loop
                        FileStream.Close()
                    End If

                End If
        End Select
        ' Reached when no source holds a match. The result is then an empty string, not the
        ' formatted value used as the key.
        LookupValueLabel = ""
    End Function

End Module
End Namespace
