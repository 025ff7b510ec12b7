' Fills the output slots of a two-by-two table from the counts in _options: four cells, the pArr
' and freqArr pairs, and the overall total in sampsizeval. Each routine writes either the raw
' counts or percentages of the overall total, of each row's pArr value, or of each column's
' freqArr value. All four routines use the same slot layout, so a caller can switch between them
' without changing how it reads the arrays. The ShowNames flag picks formatted text or bare
' numbers. The routines only read _options and _suffix, so no call order is needed between them.
Option Strict Off
Option Explicit On

Imports System.Math
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class Prop2Inference2014


#Region " Class Variables "

#End Region

#Region " Sample Configuration "

    ''' <summary>
    ''' Copies the counts unchanged. Cell (1,1) gets n1, (1,2) r1, (2,1) n2 and (2,2) r2, and index
    ''' 1 or 2 of pArr and freqArr gets the matching value, so each array must allow index 2. With
    ''' ShowNames the slots get text formatted with CountFormat and no suffix; otherwise they get
    ''' the raw values. sampsizeval is ByRef because the routine replaces it, while the arrays are
    ''' filled element by element.
    ''' </summary>
    Private Sub TransferCells(ByRef nArr(,) As Object, ByRef sampsizeval As Object, ByRef pArr() As Object, ByRef freqArr() As Object, Optional ByVal ShowNames As Boolean = True)

        If ShowNames = True Then
            nArr(1, 1) = FormatHelpers.FormatNumber(_options.n1, _options.CountFormat)
            nArr(1, 2) = FormatHelpers.FormatNumber(_options.r1, _options.CountFormat)
            nArr(2, 1) = FormatHelpers.FormatNumber(_options.n2, _options.CountFormat)
            nArr(2, 2) = FormatHelpers.FormatNumber(_options.r2, _options.CountFormat)
            pArr(1) = FormatHelpers.FormatNumber(_options.p1, _options.CountFormat)
            pArr(2) = FormatHelpers.FormatNumber(_options.p2, _options.CountFormat)
            freqArr(1) = FormatHelpers.FormatNumber(_options.f1, _options.CountFormat)
            freqArr(2) = FormatHelpers.FormatNumber(_options.f2, _options.CountFormat)
            sampsizeval = FormatHelpers.FormatNumber(_options.tn, _options.CountFormat)

        Else
            nArr(1, 1) = _options.n1
            nArr(1, 2) = _options.r1
            nArr(2, 1) = _options.n2
            nArr(2, 2) = _options.r2
            pArr(1) = _options.p1
            pArr(2) = _options.p2
            freqArr(1) = _options.f1
            freqArr(2) = _options.f2
            sampsizeval = _options.tn

        End If

    End Sub


    ''' <summary>
    ''' Divides every slot by the overall total tn. For example, with tn = 200 and n1 = 50, cell
    ''' (1,1) becomes 25 and the total slot becomes 100.
    ''' </summary>
    Private Sub WriteOverallPercentages(ByRef nArr(,) As Object, ByRef sampsizeval As Object, ByRef pArr() As Object, ByRef freqArr() As Object, Optional ByVal ShowNames As Boolean = True)

        Dim n1 As Double = 0d
        Dim n2 As Double = 0d
        Dim r1 As Double = 0d
        Dim r2 As Double = 0d
        Dim p1 As Double = 0d
        Dim p2 As Double = 0d
        Dim f1 As Double = 0d
        Dim f2 As Double = 0d
        Dim tn As Double

        tn = 0d

        ' When tn is zero or negative, the division is skipped, so every slot, the total included,
        ' keeps its initial 0 instead of failing.
        If (_options.tn > 0) Then
            n1 = 100d * _options.n1 / _options.tn
            n2 = 100d * _options.n2 / _options.tn
            r1 = 100d * _options.r1 / _options.tn
            r2 = 100d * _options.r2 / _options.tn
            p1 = 100d * _options.p1 / _options.tn
            p2 = 100d * _options.p2 / _options.tn
            f1 = 100d * _options.f1 / _options.tn
            f2 = 100d * _options.f2 / _options.tn
            tn = 100d
        End If

        ' Text output appends _suffix after formatting with PercentFormat, while the numeric
        ' branch stores plain Doubles without the suffix.
        If ShowNames = True Then
            nArr(1, 1) = FormatHelpers.FormatNumber(n1, _options.PercentFormat) & _suffix
            nArr(1, 2) = FormatHelpers.FormatNumber(r1, _options.PercentFormat) & _suffix
            nArr(2, 1) = FormatHelpers.FormatNumber(n2, _options.PercentFormat) & _suffix
            nArr(2, 2) = FormatHelpers.FormatNumber(r2, _options.PercentFormat) & _suffix
            pArr(1) = FormatHelpers.FormatNumber(p1, _options.PercentFormat) & _suffix
            pArr(2) = FormatHelpers.FormatNumber(p2, _options.PercentFormat) & _suffix
            freqArr(1) = FormatHelpers.FormatNumber(f1, _options.PercentFormat) & _suffix
            freqArr(2) = FormatHelpers.FormatNumber(f2, _options.PercentFormat) & _suffix
            sampsizeval = FormatHelpers.FormatNumber(tn, _options.PercentFormat) & _suffix

        Else
            nArr(1, 1) = n1
            nArr(1, 2) = r1
            nArr(2, 1) = n2
            nArr(2, 2) = r2
            pArr(1) = p1
            pArr(2) = p2
            freqArr(1) = f1
            freqArr(2) = f2
            sampsizeval = tn

        End If

    End Sub

    ''' <summary>
    ''' Takes each cell as a percentage of its row: row 1 cells are divided by p1 and row 2 cells by
    ''' p2. For example, with p1 = 40, n1 = 10 and r1 = 30, the cells show 25 and 75.
    ''' </summary>
    Private Sub WriteRowPercentages(ByRef nArr(,) As Object, ByRef sampsizeval As Object, ByRef pArr() As Object, ByRef freqArr() As Object, Optional ByVal ShowNames As Boolean = True)

        Dim n1 As Double = 0d
        Dim n2 As Double = 0d
        Dim r1 As Double = 0d
        Dim r2 As Double = 0d
        Dim p1 As Double = 0d
        Dim p2 As Double = 0d
        Dim f1 As Double = 0d
        Dim f2 As Double = 0d
        Dim tn As Double

        tn = 0d

        ' Each row is guarded separately, so a row whose p value is zero shows 0 in both of its
        ' cells while the other row is still computed.
        If (_options.p1 > 0) Then
            n1 = 100d * _options.n1 / _options.p1
            r1 = 100d * _options.r1 / _options.p1
        End If

        If (_options.p2 > 0) Then
            n2 = 100d * _options.n2 / _options.p2
            r2 = 100d * _options.r2 / _options.p2
        End If

        ' The p slots are set to 100 only when tn is positive, so an empty table shows 0 there
        ' even if p1 or p2 is nonzero. The freqArr slots fall back to percentages of the overall
        ' total, as in WriteOverallPercentages.
        If (_options.tn > 0) Then
            p1 = 100d
            p2 = 100d
            f1 = 100d * _options.f1 / _options.tn
            f2 = 100d * _options.f2 / _options.tn
            tn = 100d
        End If

        If ShowNames = True Then
            nArr(1, 1) = FormatHelpers.FormatNumber(n1, _options.PercentFormat) & _suffix
            nArr(1, 2) = FormatHelpers.FormatNumber(r1, _options.PercentFormat) & _suffix
            nArr(2, 1) = FormatHelpers.FormatNumber(n2, _options.PercentFormat) & _suffix
            nArr(2, 2) = FormatHelpers.FormatNumber(r2, _options.PercentFormat) & _suffix
            pArr(1) = FormatHelpers.FormatNumber(p1, _options.PercentFormat) & _suffix
            pArr(2) = FormatHelpers.FormatNumber(p2, _options.PercentFormat) & _suffix
            freqArr(1) = FormatHelpers.FormatNumber(f1, _options.PercentFormat) & _suffix
            freqArr(2) = FormatHelpers.FormatNumber(f2, _options.PercentFormat) & _suffix
            sampsizeval = FormatHelpers.FormatNumber(tn, _options.PercentFormat) & _suffix

        Else
            nArr(1, 1) = n1
            nArr(1, 2) = r1
            nArr(2, 1) = n2
            nArr(2, 2) = r2
            pArr(1) = p1
            pArr(2) = p2
            freqArr(1) = f1
            freqArr(2) = f2
            sampsizeval = tn

        End If

    End Sub

    ''' <summary>
    ''' Takes each cell as a percentage of its column: n1 and n2 are divided by f1, and r1 and r2 by
    ''' f2. For example, with f1 = 50, n1 = 20 and n2 = 30, the column shows 40 and 60.
    ''' </summary>
    Private Sub WriteColumnPercentages(ByRef nArr(,) As Object, ByRef sampsizeval As Object, ByRef pArr() As Object, ByRef freqArr() As Object, Optional ByVal ShowNames As Boolean = True)

        Dim n1 As Double = 0d
        Dim n2 As Double = 0d
        Dim r1 As Double = 0d
        Dim r2 As Double = 0d
        Dim p1 As Double = 0d
        Dim p2 As Double = 0d
        Dim f1 As Double = 0d
        Dim f2 As Double = 0d
        Dim tn As Double

        tn = 0d

        ' A column whose f value is zero keeps 0 in both of its cells instead of dividing by zero,
        ' and the other column is unaffected.
        If (_options.f1 > 0) Then
            n1 = 100d * _options.n1 / _options.f1
            n2 = 100d * _options.n2 / _options.f1
        End If

        If (_options.f2 > 0) Then
            r1 = 100d * _options.r1 / _options.f2
            r2 = 100d * _options.r2 / _options.f2
        End If

        ' The same rule as the row version, with the roles of the two arrays swapped: the p slots
        ' become shares of tn, and the freqArr slots and the total are set to 100 only when tn is
        ' positive.
        If (_options.tn > 0) Then
            p1 = 100d * _options.p1 / _options.tn
            p2 = 100d * _options.p2 / _options.tn
            f1 = 100d
            f2 = 100d
            tn = 100d
        End If

        If ShowNames = True Then
            nArr(1, 1) = FormatHelpers.FormatNumber(n1, _options.PercentFormat) & _suffix
            nArr(1, 2) = FormatHelpers.FormatNumber(r1, _options.PercentFormat) & _suffix
            nArr(2, 1) = FormatHelpers.FormatNumber(n2, _options.PercentFormat) & _suffix
            nArr(2, 2) = FormatHelpers.FormatNumber(r2, _options.PercentFormat) & _suffix
            pArr(1) = FormatHelpers.FormatNumber(p1, _options.PercentFormat) & _suffix
            pArr(2) = FormatHelpers.FormatNumber(p2, _options.PercentFormat) & _suffix
            freqArr(1) = FormatHelpers.FormatNumber(f1, _options.PercentFormat) & _suffix
            freqArr(2) = FormatHelpers.FormatNumber(f2, _options.PercentFormat) & _suffix
            sampsizeval = FormatHelpers.FormatNumber(tn, _options.PercentFormat) & _suffix

        Else
            nArr(1, 1) = n1
            nArr(1, 2) = r1
            nArr(2, 1) = n2
            nArr(2, 2) = r2
            pArr(1) = p1
            pArr(2) = p2
            freqArr(1) = f1
            freqArr(2) = f2
            sampsizeval = tn

        End If

    End Sub


#End Region

End Class
End Namespace
