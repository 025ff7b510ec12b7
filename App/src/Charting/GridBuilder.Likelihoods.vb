' Builds a table of recorded group against classified group for records, scoring each group either
' by a plain linear sum or by prior-weighted probabilities. ReadSubjectRow loads one row into
' _varValues and codes its missingness. ComputeLikelihoods turns those values into per-group
' scores in _scores and picks _classifiedGroup. TallyClassifications walks every record, calls
' ClassifySubject, and counts each pairing. Because the methods share state through these fields,
' _classifiedGroup must be set for a record before that record is tallied.
Namespace Charting
    Partial Friend NotInheritable Class GridBuilder
        Private ClassificationCounts(,) As Integer
        Private _actualGroup As Integer
        Private _subjectIndex As Integer
        Private _maxIndex As Integer
        Private _classifiedGroup As Integer
        Private _targetIndex As Integer
        Private _missingState As Integer
        Private _observedCount As Integer
        Private _subjects() As Context.DataRecord
        Private _subjectCount As Integer
        Private _modelType As Integer
        Private _logWeights() As Double
        Private _normalizer As Double
        Private _missingScan As Integer
        Private _arguments() As ValueModule.ValueType
        Private _varValues() As Object
        Private _anyMissing As Integer
        Private _currentValue As Double
        Private _savedValue As Object
        Private _maxValue As Double
        ''' <summary>
        ''' Per-group scores indexed 1 to MaxIndex; after ComputeLikelihoods, index 0 holds the
        ''' highest of them.
        ''' </summary>
        Private _scores() As Double
        Private _outcomeFactors() As StatisticalTypes.FactorType

        Private Sub TallyClassifications()
            RichTextHelper.AppendNote(Panel.RichTextBox_Notes, SectionTitles(90))
            ' ReDim without Preserve discards earlier counts, so the table is all zeros again even
            ' when the method exits early below.
            ReDim ClassificationCounts(MaxIndex, MaxIndex)
            If EnteredCount = 0 Then
                Exit Sub
            End If
            ' Records with MissingState 1 or -1 are skipped entirely; state 2 is still classified,
            ' but only state 0 is counted.
            For _subjectIndex = 1 To _subjectCount
                If Math.Abs(_subjects(_subjectIndex).MissingState) <> 1 Then
                    ClassifySubject()
                    If _subjects(_subjectIndex).MissingState = 0 Then
                        _actualGroup = _subjects(_subjectIndex).GroupIndex
                        If Not (_actualGroup = 0) And _actualGroup <= MaxIndex Then
                            ' Row 0 and column 0 hold marginal totals, and ClassificationCounts(0, 0) holds the
                            ' grand total of tallied records.
                            ClassificationCounts(_actualGroup, _classifiedGroup) = ClassificationCounts(_actualGroup, _classifiedGroup) + 1
                            ClassificationCounts(0, _classifiedGroup) = ClassificationCounts(0, _classifiedGroup) + 1
                            ClassificationCounts(_actualGroup, 0) = ClassificationCounts(_actualGroup, 0) + 1
                            ClassificationCounts(0, 0) = ClassificationCounts(0, 0) + 1
                        End If
                    End If
                End If
            Next
        End Sub

        Private Sub ComputeLikelihoods()
            _scores(0) = 0
            ' Model type 1 leaves raw linear sums unnormalized; every other type turns the scores
            ' into probabilities that sum to 1.
            If _modelType = 1 Then
                For _rowIndex = 1 To MaxIndex
                    _scores(_rowIndex) = Weights(_rowIndex, 0)
                    ' Only factors whose VisitState is 1 contribute, so any other factor acts as
                    ' if its weight were zero.
                    For InnerStep = 1 To _columnTotal
                        If VisitState(InnerStep) = 1 Then
                            _scores(_rowIndex) = _scores(_rowIndex) + _varValues(_factors(InnerStep).Var.VarNo) * Weights(_rowIndex, InnerStep)
                        End If
                    Next
                Next
            Else
                _observedCount = 0
                For _rowIndex = 1 To MaxIndex
                    _scores(_rowIndex) = MatrixC(_rowIndex, 0)
                    For InnerStep = 1 To _columnTotal
                        If VisitState(InnerStep) = 1 Then
                            ' This is incremented inside the row loop, so it ends at MaxIndex
                            ' times the visited factors; for example, 3 groups and 4 visited
                            ' factors give 12.
                            _observedCount = _observedCount + 1
                            _currentValue = CDbl(_varValues(_factors(InnerStep).Var.VarNo))
                            _scores(_rowIndex) = _scores(_rowIndex) + _varValues(_factors(InnerStep).Var.VarNo) * MatrixC(_rowIndex, InnerStep)
                        End If
                    Next
                Next
                _maxIndex = 1
                For _rowIndex = 1 To MaxIndex
                    ' Adding the log of the group's weight puts a log prior on top of the linear
                    ' term before the scores are normalized.
                    _scores(_rowIndex) = _scores(_rowIndex) + Math.Log(_logWeights(_rowIndex))
                    If _scores(_rowIndex) > _scores(_maxIndex) Then
                        _maxIndex = _rowIndex
                    End If
                Next
                _maxValue = _scores(_maxIndex)
                _normalizer = 0
                For _rowIndex = 1 To MaxIndex
                    ' Subtracting the largest score keeps every exponential at most 1, so large
                    ' scores cannot overflow; for example, scores 2 and 0 give terms 1 and about
                    ' 0.135, a normalizer of 1.135, and probabilities of about 0.881 and 0.119.
                    _normalizer += Math.Exp(_scores(_rowIndex) - _maxValue)
                Next
                For _rowIndex = 1 To MaxIndex
                    _scores(_rowIndex) = Math.Exp(_scores(_rowIndex) - _maxValue) / _normalizer
                Next
            End If
            ' The comparison is strict, so on a tie the lower group number wins.
            _scores(0) = _scores(1)
            _classifiedGroup = 1
            For _rowIndex = 2 To MaxIndex
                If _scores(0) < _scores(_rowIndex) Then
                    _scores(0) = _scores(_rowIndex)
                    _classifiedGroup = _rowIndex
                End If
            Next
        End Sub

        Private Sub ReadSubjectRow()
            ExportHelpers.ApplyRowValues(PivotIndex, _targetIndex, _arguments, _varValues, _missingState)
            ' A nonzero code from ApplyRowValues is rebuilt from the argument flags: 0 means
            ' target and scanned arguments are present, 1 means only scanned arguments are
            ' missing, 2 means only the target is missing, and -1 means both are.
            If _missingState <> 0 Then
                _anyMissing = 0
                ' The scan stops at the first missing argument, because only whether any argument
                ' is missing matters.
                For _missingScan = 1 To _columnTotal
                    If _arguments(_missingScan).IsMissing Then
                        _anyMissing = 1
                        Exit For
                    End If
                Next
                If _arguments(_targetIndex).IsMissing = 0 Then
                    If _anyMissing = 0 Then
                        _missingState = 0
                    Else
                        _missingState = 1
                    End If
                ElseIf _anyMissing = 0 Then
                    _missingState = 2
                Else
                    _missingState = -1
                End If
            End If
            ' Without a target value there is no recorded group, so _actualGroup is 0, and
            ' TallyClassifications never counts a group of 0.
            If _arguments(_targetIndex).IsMissing = 0 Then
                _savedValue = _varValues(_outcomeFactors(1).Var.VarNo)
                FindActualGroup()
            Else
                _actualGroup = 0
            End If
        End Sub
    End Class
End Namespace
