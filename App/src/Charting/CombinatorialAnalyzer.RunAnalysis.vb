' Removes each lower-order term's value from every matching cell of the higher terms that contain
' it, then computes a square-root spread value for every cell of each masked term. Factors are
' named by the letters A, B, C… in Vocabulary labels, and the bits of a term index encode its
' factor set. RunAnalysis first saves _baseValues2 and _cellValues, then runs Calculate and
' UpdateNotesPanel. It then makes two passes over the masked terms and finally writes the saved
' values back into _moments, _cellValues and _baseValues2. Both passes share the scratch arrays
' _flags, _activeFlags, _altFlags and _columnSizes and loop counters held as fields, and
' RankStatistics.GetCellIndex and NextLevel read the current level pattern from these.
Namespace Charting
Partial Friend NotInheritable Class CombinatorialAnalyzer

    Private Sub RunAnalysis()
        ' mv and mnv hold copies of _baseValues2 and _cellValues for indices 0 to _lowIndex,
        ' because Calculate and the passes below change the shared arrays; the copies are written
        ' back at the end.
        Dim mv() As Double
        Dim mnv() As Double

        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(78))
        Phase = 2
        ReDim mnv(_lowIndex), mv(_lowIndex)

        For Index = 0 To _lowIndex

            mv(Index) = _baseValues2(Index)
            mnv(Index) = _cellValues(Index)

        Next
        Calculate()
        ' Calculate and UpdateNotesPanel report failure only through _errorMessage, and a
        ' non-empty message ends the run before either pass.
        If Len(_errorMessage) > 0 Then
            Exit Sub
        End If
        UpdateNotesPanel()
        If Len(_errorMessage) > 0 Then
            Exit Sub
        End If

        ' _altFlags and _columnSizes are indexed by factor number from 1 to InputSize, so they are
        ' sized to match before the passes use them.
        ReDim _altFlags(InputSize), _columnSizes(InputSize)

        For Index = 1 To VocabSize - 1

            ' AppHelpers.Tick is called on every eighth term index instead of on every one.
            If Index Mod 8 = 0 Then
                Call AppHelpers.Tick()
            End If

            ' The letters of a masked term's label select its factors, with factor n matched by
            ' the character Chr(n + 64), so "AC" selects factors 1 and 3.
            If Mask(Index) = 1 Then

                _patternLength = Len(Vocabulary(Index))
                _currentLabel = Vocabulary(Index)
                ' _comboCount2 becomes the number of cells in the term; for "AC" with 3 and 4
                ' levels that is 12. _activeFlags starts each included factor at level 1 and holds
                ' 0 for the others.
                _comboCount2 = 1

                For _rowIndex2 = 1 To InputSize

                    If InStr(_currentLabel, CStr(Chr(_rowIndex2 + 64))) > 0 Then

                        _flags(_rowIndex2) = 1
                        _activeFlags(_rowIndex2) = 1
                        _comboCount2 = _comboCount2 * _levels(_rowIndex2)

                    Else

                        _activeFlags(_rowIndex2) = 0
                        _flags(_rowIndex2) = 0

                    End If

                Next _rowIndex2

                For _rowIndex = 1 To _comboCount2
                    RankStatistics.GetCellIndex(InputSize, _activeFlags, _interactionWeights, _groupIndex)
                    ' Terms are visited in ascending index order, and every subset of a term has a
                    ' smaller index, so this cell of _means has already had its lower-order
                    ' contributions removed when it is read.
                    _average = _means(_groupIndex)

                    For _maskIndex = Index + 1 To VocabSize

                        ' The bit test keeps only the higher terms whose factor set contains every
                        ' factor of the current term.
                        If (_maskIndex And Index) = Index Then 'Is a subset

                            _altPatternLength = Len(Vocabulary(_maskIndex))
                            _altLabel = Vocabulary(_maskIndex)
                            _altComboCount = 1

                            For _rowIndex2 = 1 To InputSize

                                If InStr(_altLabel, CStr(Chr(_rowIndex2 + 64))) > 0 Then

                                    _altFlags(_rowIndex2) = 1
                                    _columnSizes(_rowIndex2) = 1
                                    _altComboCount = _altComboCount * _levels(_rowIndex2)

                                Else

                                    _columnSizes(_rowIndex2) = 0
                                    _altFlags(_rowIndex2) = 0

                                End If

                            Next _rowIndex2

                            For _cycleCount = 1 To _altComboCount
                                RankStatistics.GetCellIndex(InputSize, _columnSizes, _interactionWeights, _levelStep)
                                _matchCount = 0

                                For _rowIndex2 = 1 To InputSize

                                    ' A factor counts only when it belongs to the current term and
                                    ' has the same level in both patterns.
                                    If _activeFlags(_rowIndex2) > 0 AndAlso _activeFlags(_rowIndex2) = _columnSizes(_rowIndex2) Then

                                        _matchCount = _matchCount + 1

                                    End If

                                Next _rowIndex2

                                ' The count reaches _patternLength only when every factor of the
                                ' current term agrees, and only then is the current cell's value
                                ' subtracted from the larger term's cell.
                                If _matchCount = _patternLength Then

                                    _means(_levelStep) = _means(_levelStep) - _average

                                End If

                                RankStatistics.NextLevel(InputSize, _levels, _columnSizes, _altFlags)

                            Next _cycleCount
                        End If
                    Next _maskIndex

                    ' NextLevel steps _activeFlags to the next level combination of the flagged
                    ' factors, so the _comboCount2 iterations visit each cell of the term.
                    RankStatistics.NextLevel(InputSize, _levels, _activeFlags, _flags)

                Next _rowIndex

            End If

        Next Index

        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(79))

        ' In the second pass, each cell of every masked term sums contributions from each
        ' non-empty subset of its factors, including the term itself, and the sum is then scaled
        ' and square-rooted.
        _resultStage = 1
        For Index = 1 To VocabSize
            If Index Mod 20 = 0 Then Call AppHelpers.Tick()

            If Mask(Index) = 1 Then

                _patternLength = Len(Vocabulary(Index))
                _currentLabel = Vocabulary(Index)
                _comboCount2 = 1

                For _rowIndex2 = 1 To InputSize

                    If InStr(_currentLabel, CStr(Chr(_rowIndex2 + 64))) > 0 Then
                        _comboCount2 = _comboCount2 * _levels(_rowIndex2)
                        _flags(_rowIndex2) = 1
                        _activeFlags(_rowIndex2) = 1
                    Else
                        _activeFlags(_rowIndex2) = 0
                        _flags(_rowIndex2) = 0
                    End If

                Next _rowIndex2

                For _rowIndex = 1 To _comboCount2

                    RankStatistics.GetCellIndex(InputSize, _activeFlags, _interactionWeights, _groupIndex)

                    For _maskIndex = 1 To Index

                        If (Index And _maskIndex) = _maskIndex Then

                            _altPatternLength = Len(Vocabulary(_maskIndex))
                            _altLabel = Vocabulary(_maskIndex)
                            _altComboCount = 1

                            ' bdh is rebuilt for each subset: subset factors keep the current
                            ' cell's level, and the other factors start at level 1 across
                            ' _altComboCount combinations.
                            Dim bdh(InputSize) As Integer

                            _residual = 1.0#

                            For _rowIndex2 = 1 To InputSize

                                If InStr(_altLabel, CStr(Chr(_rowIndex2 + 64))) > 0 Then

                                    _altFlags(_rowIndex2) = _flags(_rowIndex2)
                                    _columnSizes(_rowIndex2) = _activeFlags(_rowIndex2)
                                    bdh(_rowIndex2) = _activeFlags(_rowIndex2)

                                    ' Each subset factor multiplies _residual by L·(L−2), so
                                    ' levels 3 and 4 give 3·1·4·2 = 24. A factor with 2 or fewer
                                    ' levels sets it to 0, and that subset then adds nothing.
                                    If _levels(_rowIndex2) > 2 Then

                                        _residual = _residual * _levels(_rowIndex2) * (_levels(_rowIndex2) - 2)

                                    Else

                                        _residual = 0.0

                                    End If

                                Else

                                    _altComboCount = _altComboCount * _levels(_rowIndex2)
                                    bdh(_rowIndex2) = 1
                                    _columnSizes(_rowIndex2) = 0
                                    _altFlags(_rowIndex2) = 0

                                End If

                            Next _rowIndex2

                            For _cycleCount = 1 To _altComboCount

                                RankStatistics.GetCellIndex(InputSize, bdh, _interactionWeights, _levelOffset)

                                If _residual > 0.0 Then

                                    ' A non-zero _comboCount selects _moments at the looked-up
                                    ' cell as divisor. Otherwise _baseValues2 through _cellMap is
                                    ' used, and values not above 1e-10 are skipped so the division
                                    ' never uses a near-zero value.
                                    If _comboCount <> 0 Then

                                        _baseValues(_groupIndex) = _baseValues(_groupIndex) + _residual / _moments(_levelOffset)

                                    Else

                                        If _baseValues2(_cellMap(_levelOffset)) > 1.0E-10 Then

                                            _baseValues(_groupIndex) = _baseValues(_groupIndex) + (_residual / _baseValues2(_cellMap(_levelOffset)))

                                        End If

                                    End If

                                End If

                                NextLevelMasked(InputSize, _levels, _columnSizes, _altFlags, bdh)

                            Next _cycleCount

                        End If

                    Next _maskIndex

                    ' For example, a sum of 6 with _offset 2 and _lowIndex 4 gives (6+2)/4/4 =
                    ' 0.5, which is then stored as its square root, about 0.707.
                    _baseValues(_groupIndex) = (_baseValues(_groupIndex) + _offset) / _lowIndex / _lowIndex

                    _baseValues(_groupIndex) = Math.Sqrt(_baseValues(_groupIndex))

                    RankStatistics.NextLevel(InputSize, _levels, _activeFlags, _flags)

                Next _rowIndex

            End If

        Next Index

        ' Index 0 receives only the _offset part, scaled the same way.
        _baseValues(0) = _offset / _lowIndex / _lowIndex
        _baseValues(0) = Math.Sqrt(_baseValues(0))

        'NEXT A ROUTINE TO PERFORM THE MATRIX RESTORATION


        _resultStage = 1


        ' Restoration starts from the cell with every factor at level 1, and AdvanceCell after
        ' each of the _lowIndex cells lets GetCellIndex return the cell for the next saved value.
        For _index = 1 To InputSize
            _activeFlags(_index) = 1
        Next


        For Index = 1 To _lowIndex

            RankStatistics.GetCellIndex(InputSize, _activeFlags, _interactionWeights, _groupIndex)
            ' The saved cell value goes into both _moments and _cellValues, and the saved
            ' _baseValues2 entry is written back.
            _moments(_groupIndex) = mnv(Index)
            _cellValues(Index) = mnv(Index)
            _baseValues2(Index) = mv(Index)
            AdvanceCell()

        Next Index

        ' Shrinks the copies to one element each once they have been written back.
        ReDim mnv(0), mv(0)

        Return


    End Sub

End Class
End Namespace
