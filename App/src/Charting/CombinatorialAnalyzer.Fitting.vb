Namespace Charting
Partial Friend NotInheritable Class CombinatorialAnalyzer

    ''' <summary>
    ''' The margin config (factor numbers, ended by 0 or by the last factor) of the full table x
    ''' (cells 1 to the product of dims, the last factor fastest, as AdvanceCell steps them) summed
    ''' into y from position locy on, the first factor of config fastest.
    ''' </summary>
    Private Sub AccumulateTotals(ByVal nvar As Integer, ByRef x() As Double, ByRef y() As Double, ByVal locy As Integer, ByVal nx As Integer, ByVal ny As Integer, ByRef dims() As Integer, ByRef config() As Integer)
        Dim cell As Integer
        For cell = 0 To MarginSize(nvar, dims, config) - 1
            y(locy + cell) = 0.0#
        Next cell
        For cell = 1 To TableSize(nvar, dims)
            y(locy + MarginCell(cell, nvar, dims, config)) += x(cell)
        Next cell
    End Sub

    ''' <summary>
    ''' One step of the proportional fitting: each cell of fit is scaled by observed margin z (from
    ''' locz on) over fitted margin y (from 1 on) of its margin cell (0 where the fitted margin is
    ''' 0). d becomes the largest difference between the two margins when that is above d.
    ''' </summary>
    Private Sub ComputeRatios(ByVal nvar As Integer, ByRef fit() As Double, ByRef y() As Double, ByRef z() As Double, ByVal locz As Integer, ByVal nx As Integer, ByVal ny As Integer, ByVal nz As Integer, ByRef dims() As Integer, ByRef config() As Integer, ByRef d As Double)
        Dim cell, j As Integer
        For cell = 0 To MarginSize(nvar, dims, config) - 1
            If Math.Abs(z(locz + cell) - y(1 + cell)) > d Then d = Math.Abs(z(locz + cell) - y(1 + cell))
        Next cell
        For cell = 1 To TableSize(nvar, dims)
            j = MarginCell(cell, nvar, dims, config)
            If y(1 + j) > 0.0# Then
                fit(cell) = fit(cell) * z(locz + j) / y(1 + j)
            Else
                fit(cell) = 0.0#
            End If
        Next cell
    End Sub

    Private Function TableSize(ByVal nvar As Integer, ByRef dims() As Integer) As Integer
        TableSize = 1
        For v As Integer = 1 To nvar
            TableSize = TableSize * dims(v)
        Next v
    End Function

    Private Function MarginSize(ByVal nvar As Integer, ByRef dims() As Integer, ByRef config() As Integer) As Integer
        MarginSize = 1
        For m As Integer = 1 To nvar
            If config(m) = 0 Then Exit For
            MarginSize = MarginSize * dims(config(m))
        Next m
    End Function

    ''' <summary>The 0-based position in margin config of full-table cell (1-based, last factor fastest).</summary>
    Private Function MarginCell(ByVal cell As Integer, ByVal nvar As Integer, ByRef dims() As Integer, ByRef config() As Integer) As Integer
        Dim level(nvar) As Integer
        Dim rest As Integer = cell - 1
        For v As Integer = nvar To 1 Step -1
            level(v) = rest Mod dims(v)
            rest = rest \ dims(v)
        Next v
        Dim stride As Integer = 1
        For m As Integer = 1 To nvar
            If config(m) = 0 Then Exit For
            MarginCell = MarginCell + level(config(m)) * stride
            stride = stride * dims(config(m))
        Next m
    End Function

    ''' <summary>Moves _activeFlags to the next cell of the table, the last factor fastest.</summary>
    Private Sub AdvanceCell()
        For _index = InputSize To 1 Step -1
            If _activeFlags(_index) < _levels(_index) Then
                _activeFlags(_index) = _activeFlags(_index) + 1
                For _dimensionCount = _index + 1 To InputSize
                    _activeFlags(_dimensionCount) = 1
                Next _dimensionCount
                _index = 0
            End If
        Next _index
    End Sub

    ''' <summary>
    ''' Steps the levels in cell of the factors outside the term (mask(i) = 0) to their next
    ''' combination, the first such factor fastest; the term's own levels stay.
    ''' </summary>
    Private Sub NextLevelMasked(ByVal factorCount As Integer, ByRef levels() As Integer, ByRef termLevels() As Integer, ByRef mask() As Integer, ByRef cell() As Integer)
        For i As Integer = 1 To factorCount
            If mask(i) = 0 Then
                cell(i) += 1
                If cell(i) <= levels(i) Then Exit Sub
                cell(i) = 1
            End If
        Next i
    End Sub

    ''' <summary>The number of combinations of k of n factors.</summary>
    Private Sub CountCombinations(ByVal n As Integer, ByVal k As Integer, ByRef count As Integer)
        count = 1
        For i As Integer = 1 To k
            count = count * (n - k + i) \ i
        Next i
    End Sub

    ''' <summary>The fit of the model without terms starts again from 1 in every cell.</summary>
    Private Sub PrepareBaseModel()
        For Index = 1 To _lowIndex
            _baseValues2(Index) = 1.0#
        Next Index
    End Sub

    ''' <summary>A run in which no case was read stops before the tables.</summary>
    Private Sub ValidateInput()
        If Len(_errorMessage) = 0 And _sigmaCount < 1 Then _errorMessage = _messages(17)
    End Sub
End Class
End Namespace
