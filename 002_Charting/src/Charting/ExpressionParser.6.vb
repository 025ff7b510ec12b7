Imports BRAVATRO.Enums
Imports System.Math
Namespace Charting
Partial Friend NotInheritable Class ExpressionParser

#Region " * * * * * * * *  Transform Commands * * * * * * * * "

#Region " *** _ROWWISE ***"
#Region " *** PrivateMembers_ROWWISE ***"
    ' The other fields used here are declared in ExpressionParser.vb.
    Private QueueLimit As Integer
    Private AlignmentBytes As Integer

#End Region


#End Region
#Region " *** _COLUMNWISE ***"
#Region " *** PrivateMembers_COLUMNWISE ***"
#End Region

    Private Sub FillBlockGrid()

        'Ucitamo u prenoseci:
        '1) broj readera:

        ScanCount = 0

        ' ScanCount becomes the ceiling of WarningCount / ChunkCount, e.g. 10 values in 3 chunks
        ' gives 4 rows. ChunkCount must be positive whenever WarningCount is above zero, or this
        ' loop never ends.
        While ScanCount * ChunkCount < WarningCount
            ScanCount += 1
        End While
        ItemCount = 0

        For TableIndex = 1 To ScanCount

            For ItemCount = 1 To ChunkCount

                ' Values are laid out column by column: with 4 rows, item 2 of row 1 is value 5.
                ' Slots past WarningCount are filled with the missing marker.
                PaddingRight = TableIndex + (ItemCount - 1) * ScanCount

                If PaddingRight <= WarningCount Then
                    TaggedObjects(SecondaryValues(1).VarNo) = ObjectItems(PaddingRight)
                Else
                    TaggedObjects(SecondaryValues(1).VarNo) = -1.7E+308    'missing
                End If

                'Row by row !
                If ItemCount = ChunkSize Then
                    ExportHelpers.RowRead(TableIndex, 1, SecondaryValues, TaggedObjects)
                End If

            Next ItemCount

            ' Progress is reported every 1000 rows to keep the interface responsive.
            If TableIndex Mod 1000 = 0 Then
                ExportHelpers.UpdateProgress("Reading data " & SecondaryValues(1).VarNo & " row " & TableIndex, False, True)
            End If

        Next TableIndex

    End Sub

    Private Sub ParseVariableSpec()

        PaddingLeft = 0

        For _searchIndex = 1 To ReportSettings.CommandCount
            If ReportSettings.Commands(_searchIndex).CommandType = 1 _
                Or ReportSettings.Commands(_searchIndex).CommandType = 3 Then

                PaddingTop = Len(ReportSettings.Commands(_searchIndex).CommandName) + 1

                ' Commands are checked in index order and the first name that prefixes the label
                ' wins. PaddingTop counts the leading slash.
                If Left(DefaultLabel, PaddingTop) = "/" & ReportSettings.Commands(_searchIndex).CommandName Then
                    ShiftAmount = _searchIndex
                    Exit For
                End If
            End If
        Next

        If ShiftAmount = 0 Then
            _errorMessage = ReportSettings.Messages(546) & ": " & DefaultLabel
            Return
        Else ' Extract subcommands
            ' Strips "/NAME" so only the subcommands remain, e.g. "/LAG 2" leaves " 2".
            DefaultLabel = Right(DefaultLabel, Len(DefaultLabel) - PaddingTop)
            FormatHelpers.ReplaceString(DefaultLabel, "| ")
            FormatHelpers.ReplaceString(DefaultLabel, " |")
        End If

        _errorMessage = ""
        FormulaHelpers.ParseFormulaTokens(DefaultLabel, FrameDelay, TertiaryValues, SocketTimeout, _errorMessage)

        If _errorMessage = "" Then 'No reading errors in subcommands

            If FrameDelay <> AlignmentBytes Then
                _errorMessage = ReportSettings.Messages(545)
                Return
            ElseIf FrameDelay < 1 Then 'No variables were selected, so no procesing is possible
                _errorMessage = ReportSettings.Messages(544)
                Return
            End If

            ReDim ExtraValues(1)

            For TimeoutSeconds = 1 To AlignmentBytes

                ' The source is read from the parsed variable, but the result goes to this
                ' selected column, which is restored before writing back.
                AlignmentPadding = SecondaryValues(TimeoutSeconds).VarNo
                'Reset the temporary result variable(procedure independent):
                ExtraValues(1) = TertiaryValues(TimeoutSeconds)
                Select Case ShiftAmount

                    ' These transforms move or rank values without arithmetic, so text columns are
                    ' kept as text.
                    Case 44, 45, 48, 49
                        ExtraValues(1).InternalType = _InternalType.TextOrNumeric
                End Select

                ' The arrays are 1-based and index 0 is unused.
                ReDim DeferredList(FillLevel)
                ReDim TaskQueue(FillLevel)

                ExportHelpers.W_InitVariable(ExtraValues(1))
                For TableIndex = 1 To FillLevel
                    ExportHelpers.ApplyRowValues(TableIndex, 1, ExtraValues, TaggedObjects, TableCount)
                    TaskQueue(TableIndex) = TaggedObjects(ExtraValues(1).VarNo)
                Next

                'Program transform:
                Select Case ShiftAmount
                    ' An error stops the whole run, so later variables stay unchanged.
                    Case 44 : ShiftValuesForward() : If Len(_errorMessage) > 0 Then Return
                    Case 45 : ShiftValuesBackward() : If Len(_errorMessage) > 0 Then Return
                    Case 46 : ComputeWindowAverage() : If Len(_errorMessage) > 0 Then Return
                    Case 47 : Prepare() : If Len(_errorMessage) > 0 Then Return
                    Case 48 : CompactValidValues()
                    Case 49 : AssignAverageRanks()
                    Case 50 : ConvertRanksToNormalScores()
                    Case 51 : Standardize()
                    Case 113 : AverageTiedValues()
                End Select

                ' Rows after the last filled result row are written back as missing.
                Dim j As Integer = ExportHelpers.FindLastFilledRow(ExtraValues(1).VarNo, FillLevel)

                ExtraValues(1).VarNo = AlignmentPadding

                ExportHelpers.W_InitVariable(ExtraValues(1))

                For TableIndex = 1 To FillLevel
                    'Write back file content 
                    If TableIndex <= j Then
                        TaggedObjects(AlignmentPadding) = DeferredList(TableIndex)
                    Else
                        TaggedObjects(AlignmentPadding) = -1.7E+308
                    End If
                    ExportHelpers.RowRead(TableIndex, 1, ExtraValues, TaggedObjects)

                    If TableIndex Mod 1000 = 0 Then
                        ExportHelpers.UpdateProgress("Reading data " & ExtraValues(1).VarNo & " row " & TableIndex, False, True)
                    End If

                Next TableIndex

            Next TimeoutSeconds

            ' The buffers are shrunk only after every variable has been processed.
            ReDim DeferredList(0)
            ReDim TaskQueue(0)

        End If

    End Sub

    Private Sub ShiftValuesForward() 'LAG_

        QueueLimit = CInt(MathHelper.ParseIntegerPart(ResourceName))

        ' The shift must leave at least one row of data.
        If QueueLimit > FillLevel - 1 Then
            _errorMessage = ReportSettings.Messages(547)
            Return
        End If

        For TableIndex = 1 To QueueLimit
            'Store an empty value for the first QueueLimit rows
            DeferredList(TableIndex) = -1.7E+308

        Next TableIndex

        For TableIndex = QueueLimit + 1 To FillLevel
            ' With a lag of 2, row 3 takes row 1 and rows 1 and 2 are missing.
            DeferredList(TableIndex) = TaskQueue(TableIndex - QueueLimit)
        Next TableIndex
    End Sub


    Private Sub ShiftValuesBackward() 'LEAD_
        QueueLimit = CInt(MathHelper.ParseIntegerPart(ResourceName))

        If QueueLimit > FillLevel - 1 Then
            _errorMessage = ReportSettings.Messages(547)
            Return
        End If

        For TableIndex = FillLevel - QueueLimit + 1 To FillLevel
            'Store an empty value for the last QueueLimit rows
            DeferredList(TableIndex) = -1.7E+308

        Next TableIndex

        For TableIndex = 1 To FillLevel - QueueLimit
            ' With a lead of 2 over 5 rows, row 1 takes row 3 and rows 4 and 5 are missing.
            DeferredList(TableIndex) = TaskQueue(TableIndex + QueueLimit)
        Next TableIndex
    End Sub


    Private Sub ComputeWindowAverage()
        QueueLimit = CInt(MathHelper.ParseIntegerPart(ResourceName))

        If QueueLimit > FillLevel - 1 Then
            _errorMessage = ReportSettings.Messages(547)
            Return
        End If

        For TableIndex = 1 To QueueLimit
            'Store an empty value for the first QueueLimit rows
            DeferredList(TableIndex) = -1.7E+308
        Next TableIndex

        ' The window holds the QueueLimit rows ending at TableIndex. Starting at QueueLimit
        ' overwrites that row's marker, so only the first QueueLimit - 1 rows stay missing. With a
        ' window of 3, row 3 is the mean of rows 1 to 3, or of rows 1 and 3 if row 2 is missing.
        For TableIndex = QueueLimit To FillLevel
            Density = 0
            BatchSize = 0
            For _searchIndex = 1 To QueueLimit
                _currentValue = TaskQueue(TableIndex - _searchIndex + 1)
                If TaskQueue(TableIndex - _searchIndex + 1) <> -1.7E+308 Then
                    BatchSize += 1
                    Density += _currentValue
                End If
            Next _searchIndex
            If BatchSize > 0 Then
                Density /= BatchSize
            Else
                ' A window with no valid values gives a missing result, not zero.
                Density = -1.7E+308
            End If
            DeferredList(TableIndex) = Density
        Next TableIndex

    End Sub

    Private Sub CompactValidValues()
        RankUtilities.Double(ExtraValues(1).DataType, FillLevel, TaskQueue)

        ColorDepth = 0 'Number of valid values in reconstructed variable.

        'Loop an original variable to find missing value:
        For TableIndex = 1 To FillLevel
            _isMissing = False

            Select Case VarType(TaskQueue(TableIndex))
                Case VariantType.Short, VariantType.Integer, _
                     VariantType.Single, VariantType.Double, _
                     VariantType.Currency, VariantType.Date
                    If TaskQueue(TableIndex) = -1.7E+308 Then
                        _isMissing = True
                    End If
                Case VariantType.String

                    If TaskQueue(TableIndex) = "" Then
                        _isMissing = True
                    End If
                Case Else
                    ' Any other type, including Nothing and Boolean, counts as missing.
                    _isMissing = True  'Protection
            End Select

            'Only if a single value is not missing:
            If Not _isMissing Then
                ColorDepth += 1
                ' Valid values are packed upward in their original order, e.g. 5, missing, 7
                ' becomes 5, 7, missing.
                DeferredList(ColorDepth) = TaskQueue(TableIndex)
            End If
        Next TableIndex

        'In the rest fields there are the remainings of original data vector:
        For TableIndex = ColorDepth + 1 To FillLevel
            DeferredList(TableIndex) = -1.7E+308
        Next TableIndex
    End Sub
#End Region

#End Region

End Class
End Namespace
