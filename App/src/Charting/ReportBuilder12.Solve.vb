Namespace Charting
Partial Friend NotInheritable Class ReportBuilder12

#Region "main module"

    'Code for Analysis

    'Orginal regression data

    ''' <summary>
    ''' For each factor, restores the rotated matrix from the original, applies every label pair
    ''' that touches the factor, and records how far one entry moved. Then derives degrees of
    ''' freedom, mean squares and ratios.
    ''' </summary>
    Private Sub Solve()

        'Calcuting the loadings and p values

        ReDim _variableSS(_size)
        ' Both arrays are filled from index 1 to _size; index 0 stays unused.
        ReDim _variableDf(_size)

        'Make sure factor1, factor2 ... are set to 0 (ok to initialize all global variables).  
        AppHelpers.Tick()

        IntOption56 = 0
        For IntOption55 = 1 To _size
            'Get the original data from matrix c, not c_copy.  c is the actual matrix 
            'c_copy is used to put the factors in for calculating out actual loadings

            For _rowIndex = 1 To ColumnCount
                IntArray13(_rowIndex) = 1
                For IntOption53 = _rowIndex To ColumnCount

                    'Rotate all the Loadings, not jsut the significant ones

                    MatrixPrinter.ComputeBlockPosition(
                                                        _rowIndex,
                                                        IntOption53,
                                                        IntOption52,
                                                        IntOption51
                                                      )
                    ' Only pairs with the column index at or above the row index are visited, so
                    ' each mapped cell is restored once per factor before any basis changes are
                    ' applied.
                    Matrix03(IntOption52, IntOption51) = Matrix02(IntOption52, IntOption51)
                Next
            Next

            For IntOption58 = 1 To IntOption72

                'Puts the factors into the correct variables
                If Assignments(IntOption58) > -1 Then
                    ' Labels of exactly four characters are read as two single-digit indices at
                    ' positions 1 and 3. Val gives 0 for a non-digit, and 0 never matches a factor
                    ' because factors start at 1.
                    If Len(Labels(IntOption58)) = 4 Then
                        IntOption50 = CInt(Val(Mid(Labels(IntOption58), 1, 1))) 'OK
                        IntOption49 = CInt(Val(Mid(Labels(IntOption58), 3, 1))) 'OK


                        ' A pair naming the same factor in both places still counts only once.
                        If IntOption50 = IntOption55 Or IntOption49 = IntOption55 Then
                            InvertBasis()
                            _variableDf(IntOption55) = _variableDf(IntOption55) + 1
                        End If
                    End If
                End If
            Next

            'Store the loads that were rotated in array c_old
            _variableSS(IntOption55) = Math.Abs(Matrix03(
                                                                IntOption60,
                                                                IntOption59) -
                                                                Matrix02(
                                                                IntOption60,
                                                                IntOption59))
            ' Changes below the tolerance are stored as exactly zero.
            If _variableSS(IntOption55) < ReportSettings.Tolerance Then
                _variableSS(IntOption55) = 0
            End If
        Next IntOption55

        'Calculating the p values

        _totalSS = Matrix04(IntOption60, IntOption59)

        ' _termSS must reach index IntOption72 + 1.
        _residualSS = _termSS(IntOption72 + 1)

        ' For example, 50 and 3 give (50 - 1) - 3 = 46.
        _totalDf = (_rowCount - 1) - _missingRowCount
        'plus 1 is for contant
        _modelDf = _keptTermCount
        _errorDf = _totalDf - _modelDf

        If _errorDf > 0 Then
            ' Adding 0.01 before truncating keeps a value like 2.9999 from dropping to 2.
            _errorMS = _residualSS / Int(_errorDf + 0.01)
        Else
            _errorMS = 0
        End If

        If _totalDf > 0 Then
            _totalMS = _totalSS / _totalDf
        Else
            _totalMS = 0
        End If

        _modelSS = _totalSS - _residualSS
        _lackOfFitSS = _residualSS - _pureErrorSS
        _lackOfFitDf = _errorDf - _pureErrorDf

        If _pureErrorDf > 0 Then
            _pureErrorMS = _pureErrorSS / _pureErrorDf
        Else
            _pureErrorMS = 0
        End If

    End Sub

#End Region


End Class
End Namespace
