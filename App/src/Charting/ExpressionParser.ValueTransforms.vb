Imports BRAVATRO.Enums
Imports System.Math
Namespace Charting
Partial Friend NotInheritable Class ExpressionParser

#Region " * * * * * * * *  Transform Commands * * * * * * * * "

#Region " *** _ROWWISE ***"
#Region " *** PrivateMembers_ROWWISE ***"
    ' The other fields used here are declared in ExpressionParser.vb.
    Private LagLength As Integer
    Private TargetCount As Integer

#End Region


#End Region
#Region " *** _COLUMNWISE ***"
#Region " *** PrivateMembers_COLUMNWISE ***"
#End Region

    Private Sub FillBlockGrid()

        'Ucitamo u prenoseci:
        '1) broj readera:

        BlockCount = 0

        ' BlockCount becomes the ceiling of FilledRowCount / BlockLength, e.g. 10 values in 3 chunks
        ' gives 4 rows. BlockLength must be positive whenever FilledRowCount is above zero, or this
        ' loop never ends.
        While BlockCount * BlockLength < FilledRowCount
            BlockCount += 1
        End While
        ItemCount = 0

        For TableIndex = 1 To BlockCount

            For ItemCount = 1 To BlockLength

                ' Values are laid out column by column: with 4 rows, item 2 of row 1 is value 5.
                ' Slots past FilledRowCount are filled with the missing marker.
                SourcePosition = TableIndex + (ItemCount - 1) * BlockCount

                If SourcePosition <= FilledRowCount Then
                    RowValues(TargetVars(1).VarNo) = ObjectItems(SourcePosition)
                Else
                    RowValues(TargetVars(1).VarNo) = -1.7E+308    'missing
                End If

                'Row by row !
                If ItemCount = PickedPosition Then
                    ExportHelpers.WriteRowValues(TableIndex, 1, TargetVars, RowValues)
                End If

            Next ItemCount

            ' Progress is reported every 1000 rows to keep the interface responsive.
            If TableIndex Mod 1000 = 0 Then
                ExportHelpers.ShowStatus("Reading data " & TargetVars(1).VarNo & " row " & TableIndex, False, True)
            End If

        Next TableIndex

    End Sub

    Private Sub ParseVariableSpec()

        PaddingLeft = 0
        CommandIndex = 0

        For _searchIndex = 1 To ReportSettings.CommandCount
            If ReportSettings.Commands(_searchIndex).CommandType = 1 _
                Or ReportSettings.Commands(_searchIndex).CommandType = 3 Then

                CommandPrefixLength = Len(ReportSettings.Commands(_searchIndex).CommandName) + 1

                ' Commands are checked in index order and the first name that prefixes the label
                ' wins. CommandPrefixLength counts the leading slash.
                If Left(Formula, CommandPrefixLength) = "/" & ReportSettings.Commands(_searchIndex).CommandName Then
                    CommandIndex = _searchIndex
                    Exit For
                End If
            End If
        Next

        If CommandIndex = 0 Then
            _errorMessage = ReportSettings.Messages(546) & ": " & Formula
            Return
        Else ' Extract subcommands
            ' Strips "/NAME" so only the subcommands remain, e.g. "/LAG 2" leaves " 2".
            Formula = Right(Formula, Len(Formula) - CommandPrefixLength)
            FormatHelpers.ReplaceString(Formula, "| ")
            FormatHelpers.ReplaceString(Formula, " |")
        End If

        _errorMessage = ""
        FormulaHelpers.ParseFormulaTokens(Formula, SourceVarCount, TertiaryValues, ColumnLimit, _errorMessage)

        If _errorMessage = "" Then 'No reading errors in subcommands

            If SourceVarCount <> TargetCount Then
                _errorMessage = ReportSettings.Messages(545)
                Return
            ElseIf SourceVarCount < 1 Then 'No variables were selected, so no procesing is possible
                _errorMessage = ReportSettings.Messages(544)
                Return
            End If

            ReDim RowVars(1)

            For LoopIndex = 1 To TargetCount

                ' The source is read from the parsed variable, but the result goes to this
                ' selected column, which is restored before writing back.
                AlignmentPadding = TargetVars(LoopIndex).VarNo
                'Reset the temporary result variable(procedure independent):
                RowVars(1) = TertiaryValues(LoopIndex)
                Select Case CommandIndex

                    ' These transforms move or rank values without arithmetic, so text columns are
                    ' kept as text.
                    Case 44, 45, 48, 49
                        RowVars(1).InternalType = _InternalType.TextOrNumeric
                End Select

                ' The arrays are 1-based and index 0 is unused.
                ReDim WorkValues(RangeRowCount)
                ReDim SourceValues(RangeRowCount)

                ExportHelpers.FillValueInfo(RowVars(1))
                For TableIndex = 1 To RangeRowCount
                    ExportHelpers.ApplyRowValues(TableIndex, 1, RowVars, RowValues, MissingCount)
                    SourceValues(TableIndex) = RowValues(RowVars(1).VarNo)
                Next

                'Program transform:
                Select Case CommandIndex
                    ' An error stops the whole run, so later variables stay unchanged.
                    Case 44 : ShiftValuesForward() : If Len(_errorMessage) > 0 Then Return
                    Case 45 : ShiftValuesBackward() : If Len(_errorMessage) > 0 Then Return
                    Case 46 : ComputeWindowAverage() : If Len(_errorMessage) > 0 Then Return
                    Case 47 : Prepare() : If Len(_errorMessage) > 0 Then Return
                    Case 48 : CompactValidValues()
                    Case 49 : AssignAverageRanks()
                    Case 50 : ConvertRanksToNormalScores()
                    Case 51 : Standardize()
                    Case 113 : AssignAverageRanks()
                End Select

                ' Rows after the last filled result row are written back as missing.
                Dim j As Integer = ExportHelpers.FindLastFilledRow(RowVars(1).VarNo, RangeRowCount)

                RowVars(1).VarNo = AlignmentPadding

                ExportHelpers.FillValueInfo(RowVars(1))

                For TableIndex = 1 To RangeRowCount
                    'Write back file content 
                    If TableIndex <= j Then
                        RowValues(AlignmentPadding) = WorkValues(TableIndex)
                    Else
                        RowValues(AlignmentPadding) = -1.7E+308
                    End If
                    ExportHelpers.WriteRowValues(TableIndex, 1, RowVars, RowValues)

                    If TableIndex Mod 1000 = 0 Then
                        ExportHelpers.ShowStatus("Reading data " & RowVars(1).VarNo & " row " & TableIndex, False, True)
                    End If

                Next TableIndex

            Next LoopIndex

            ' The buffers are shrunk only after every variable has been processed.
            ReDim WorkValues(0)
            ReDim SourceValues(0)

        End If

    End Sub

    Private Sub ShiftValuesForward() 'LAG_

        LagLength = CInt(MathHelper.ParseIntegerPart(LagText))

        ' The shift must leave at least one row of data.
        If LagLength > RangeRowCount - 1 Then
            _errorMessage = ReportSettings.Messages(547)
            Return
        End If

        For TableIndex = 1 To LagLength
            'Store an empty value for the first LagLength rows
            WorkValues(TableIndex) = -1.7E+308

        Next TableIndex

        For TableIndex = LagLength + 1 To RangeRowCount
            ' With a lag of 2, row 3 takes row 1 and rows 1 and 2 are missing.
            WorkValues(TableIndex) = SourceValues(TableIndex - LagLength)
        Next TableIndex
    End Sub


    Private Sub ShiftValuesBackward() 'LEAD_
        LagLength = CInt(MathHelper.ParseIntegerPart(LagText))

        If LagLength > RangeRowCount - 1 Then
            _errorMessage = ReportSettings.Messages(547)
            Return
        End If

        For TableIndex = RangeRowCount - LagLength + 1 To RangeRowCount
            'Store an empty value for the last LagLength rows
            WorkValues(TableIndex) = -1.7E+308

        Next TableIndex

        For TableIndex = 1 To RangeRowCount - LagLength
            ' With a lead of 2 over 5 rows, row 1 takes row 3 and rows 4 and 5 are missing.
            WorkValues(TableIndex) = SourceValues(TableIndex + LagLength)
        Next TableIndex
    End Sub


    Private Sub ComputeWindowAverage()
        LagLength = CInt(MathHelper.ParseIntegerPart(LagText))

        If LagLength > RangeRowCount - 1 Then
            _errorMessage = ReportSettings.Messages(547)
            Return
        End If

        For TableIndex = 1 To LagLength
            'Store an empty value for the first LagLength rows
            WorkValues(TableIndex) = -1.7E+308
        Next TableIndex

        ' The window holds the LagLength rows ending at TableIndex. Starting at LagLength
        ' overwrites that row's marker, so only the first LagLength - 1 rows stay missing. With a
        ' window of 3, row 3 is the mean of rows 1 to 3, or of rows 1 and 3 if row 2 is missing.
        For TableIndex = LagLength To RangeRowCount
            Density = 0
            WindowCount = 0
            For _searchIndex = 1 To LagLength
                _currentValue = SourceValues(TableIndex - _searchIndex + 1)
                If SourceValues(TableIndex - _searchIndex + 1) <> -1.7E+308 Then
                    WindowCount += 1
                    Density += _currentValue
                End If
            Next _searchIndex
            If WindowCount > 0 Then
                Density /= WindowCount
            Else
                ' A window with no valid values gives a missing result, not zero.
                Density = -1.7E+308
            End If
            WorkValues(TableIndex) = Density
        Next TableIndex

    End Sub

    Private Sub CompactValidValues()
        RankUtilities.SortValues(RowVars(1).DataType, RangeRowCount, SourceValues)

        ValidCount = 0 'Number of valid values in reconstructed variable.

        'Loop an original variable to find missing value:
        For TableIndex = 1 To RangeRowCount
            _isMissing = False

            Select Case VarType(SourceValues(TableIndex))
                Case VariantType.Short, VariantType.Integer, _
                     VariantType.Single, VariantType.Double, _
                     VariantType.Currency, VariantType.Date
                    If SourceValues(TableIndex) = -1.7E+308 Then
                        _isMissing = True
                    End If
                Case VariantType.String

                    If SourceValues(TableIndex) = "" Then
                        _isMissing = True
                    End If
                Case Else
                    ' Any other type, including Nothing and Boolean, counts as missing.
                    _isMissing = True  'Protection
            End Select

            'Only if a single value is not missing:
            If Not _isMissing Then
                ValidCount += 1
                ' Valid values are packed upward in their original order, e.g. 5, missing, 7
                ' becomes 5, 7, missing.
                WorkValues(ValidCount) = SourceValues(TableIndex)
            End If
        Next TableIndex

        'In the rest fields there are the remainings of original data vector:
        For TableIndex = ValidCount + 1 To RangeRowCount
            WorkValues(TableIndex) = -1.7E+308
        Next TableIndex
    End Sub

    ' The rank, normal-score and standardizing transforms. Like the other program transforms they
    ' read the variable from SourceValues(1..RangeRowCount) and write the result to WorkValues; a missing
    ' value (-1.7E+308, text or empty) stays missing and is left out of the ranks and the moments.

    ''' <summary>Reads the valid numbers of SourceValues: their values and rows, 1-based.</summary>
    Private Function CollectValidNumbers(ByRef values() As Double, ByRef rows() As Integer) As Integer
        Dim n As Integer = 0
        ReDim values(RangeRowCount)
        ReDim rows(RangeRowCount)
        For row As Integer = 1 To RangeRowCount
            WorkValues(row) = -1.7E+308
            Select Case VarType(SourceValues(row))
                Case VariantType.Short, VariantType.Integer, VariantType.Long, _
                     VariantType.Single, VariantType.Double, VariantType.Decimal
                    If CDbl(SourceValues(row)) <> -1.7E+308 Then
                        n += 1
                        values(n) = CDbl(SourceValues(row))
                        rows(n) = row
                    End If
            End Select
        Next row
        Return n
    End Function

    ''' <summary>
    ''' The ranks of the n values, ascending from 1; tied values share the mean of their ranks,
    ''' e.g. 4, 7, 7, 9 rank 1, 2.5, 2.5, 4.
    ''' </summary>
    Private Function AverageRanks(ByVal n As Integer, ByVal values() As Double) As Double()
        Dim order() As Integer = Nothing
        Dim ranks(n) As Double
        ReDim order(n)
        RankUtilities.SortIndices2(n, values, order)
        Dim first As Integer = 1
        Do While first <= n
            Dim last As Integer = first
            Do While last < n AndAlso values(order(last + 1)) = values(order(first))
                last += 1
            Loop
            For k As Integer = first To last
                ranks(order(k)) = (first + last) / 2.0
            Next k
            first = last + 1
        Loop
        Return ranks
    End Function

    Private Sub AssignAverageRanks() 'RANK_
        Dim values() As Double = Nothing
        Dim rows() As Integer = Nothing
        Dim n As Integer = CollectValidNumbers(values, rows)
        Dim ranks() As Double = AverageRanks(n, values)
        For k As Integer = 1 To n
            WorkValues(rows(k)) = ranks(k)
        Next k
    End Sub

    ''' <summary>
    ''' Normal scores of the ranks (Blom): the normal quantile of (rank - 3/8) / (n + 1/4).
    ''' </summary>
    Private Sub ConvertRanksToNormalScores() 'NSCORE_
        Dim values() As Double = Nothing
        Dim rows() As Integer = Nothing
        Dim n As Integer = CollectValidNumbers(values, rows)
        Dim ranks() As Double = AverageRanks(n, values)
        For k As Integer = 1 To n
            WorkValues(rows(k)) = MathHelper2.InverseNormal((ranks(k) - 0.375) / (n + 0.25))
        Next k
    End Sub

    ''' <summary>
    ''' (value - mean) / standard deviation (divisor n - 1). Fewer than two values, or no spread,
    ''' leave the variable missing.
    ''' </summary>
    Private Sub Standardize() 'STANDARDIZE_
        Dim values() As Double = Nothing
        Dim rows() As Integer = Nothing
        Dim n As Integer = CollectValidNumbers(values, rows)
        If n < 2 Then Return
        Dim mean As Double = 0
        For k As Integer = 1 To n
            mean += values(k)
        Next k
        mean /= n
        Dim ss As Double = 0
        For k As Integer = 1 To n
            ss += (values(k) - mean) ^ 2
        Next k
        Dim sd As Double = Math.Sqrt(ss / (n - 1))
        If sd = 0 Then Return
        For k As Integer = 1 To n
            WorkValues(rows(k)) = (values(k) - mean) / sd
        Next k
    End Sub
#End Region

#End Region

End Class
End Namespace
