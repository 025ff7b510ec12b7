' Dense and sparse matrix routines built on Gauss-Jordan sweeps, LU, triangular, eigen and
' singular-value decompositions, plus per-group medians and quartiles. Most routines index arrays
' from 1, with arrays declared using n as the upper bound; the exceptions are the quantile
' routines that also loop over group 0 and the count held in ist(i,0). Results come back through
' ByRef arguments: some routines ReDim their outputs, while others write into arrays the caller
' must already have sized. ComputeDeterminant calls ComputeLuDecomposition, and ComputeGramMatrix
' passes a Cholesky factor to InvertSymmetricMatrix. The quadratic-form and eigenvalue routines
' hand inversion and decomposition to MatrixPrinter. In the sweep routines a rejected pivot either
' leaves g untouched or zeroes the pivot row and column instead of raising an error.
Namespace Charting
Module MatrixRoutines
'================================================================================
' Subroutine   : ApplyPivotToBasis
'--------------------------------------------------------------------------------
' Description  : carries out the standard Gauss-Jordan transformation with a
'                pivot at position ( p,p ). The pivot is always selected as a
'                position that is "currently" on the diagonal of g.
'                If the matrix to be swept is denoted g, and position ( p,p )
'                is selected, a row k for each other k is swept as follows:
'
'                   g( k,j ) = g( k,j ) - g( k,p ) * g( p,j ) / g( p,p )  for j <> p
'                   g( k,p ) = g( k,p ) / g( p,p )
'                   g( p,p ) = 1 / g( p,p )
'=================================================================================
Public Sub ApplyPivotToBasis(ByRef p As Integer, ByRef n As Integer, ByRef g As Double(,), ByRef ist As Integer())
    ' Each logical position (i,j) is passed to MatrixPrinter.EqualSS, and the two indices it
    ' returns are what address g, so every read and write below goes through that mapping.
    Dim work1, work2, T_ As Double
    Dim ir, jc, ip, jp, ii, l, ij, jj, kp, lp As Integer
    ' pivot element g(p,p)
    Call MatrixPrinter.EqualSS(p, p, ip, jp)
    work1 = g(ip, jp)
    ' A pivot below ReportSettings.Tolerance makes the whole call a no-op, so g and ist come back
    ' unchanged; for a non-negative tolerance this includes every zero or negative pivot.
    If (work1 < ReportSettings.Tolerance) Then Return
    ' scale the pivot column
    For ir = 1 To n
        ' After this loop the pivot column holds its entries divided by the pivot, and the pivot
        ' entry itself is 1 until the last step replaces it.
        Call MatrixPrinter.EqualSS(ir, p, ii, l)
        g(ii, l) = g(ii, l) / work1
    Next ir

    ' do the transformation
    For ir = 1 To n
        If (ir <> p) Then
            Call MatrixPrinter.EqualSS(ir, p, ii, l)
            work2 = g(ii, l)
            ' The stored g(ir,p) changes sign only when ist(p) and ist(ir) differ and p < ir; the
            ' column entries read in the inner loop follow the same rule, with jc < p.
            If (ist(p) <> ist(ir)) Then
                If (p < ir) Then work2 = -work2
            End If
            ' work2 was divided by the pivot, so multiplying by work1 restores the unscaled
            ' g(ir,p), and T_ times the scaled g(jc,p) below is the g(k,p)*g(p,j)/g(p,p) term of
            ' the header formula.
            T_ = work1 * work2
            ' Each row updates only columns jc from ir to n, that is, logical positions on or
            ' right of the diagonal.
            For jc = ir To n
                Call MatrixPrinter.EqualSS(ir, jc, ij, jj)
                If (jc <> p) Then
                    Call MatrixPrinter.EqualSS(jc, p, kp, lp)
                    work2 = g(kp, lp)
                    If (ist(p) <> ist(jc)) Then
                        If (jc < p) Then
                            work2 = -work2
                        End If
                    End If
                    g(ij, jj) = g(ij, jj) - T_ * work2
                End If
            Next
            ' set value for off-diagonals
            If (ir < p) Then g(ii, l) = -g(ii, l)
        End If
    Next
    ' The pivot entry, scaled to 1 by the first loop, becomes the reciprocal of the pivot as the
    ' header formula requires.
    g(ip, jp) = 1.0 / work1
    ' ist(p) toggles between 0 and 1, so sweeping the same position twice restores its flag, and
    ' the sign tests above compare the flags of two indices.
    If (ist(p) = 0) Then
        ist(p) = 1
    Else
        ist(p) = 0
    End If
End Sub

''' <summary>
''' Dense Gauss-Jordan sweep on pivot (p,p) over n rows and ncol columns; ncol may exceed n, so
''' extra columns go through the same row operations. work1 returns the pivot used, or 0 when g(p,p)
''' is not above tol. Example with n = ncol = 2, g = [[4,2],[2,3]] and p = 1: work1 = 4, row 1
''' becomes [1, 0.5], row 2 becomes [0, 2] and then g(2,1) = -2/4 = -0.5, and finally g(1,1) = 0.25,
''' giving [[0.25, 0.5], [-0.5, 2]].
''' </summary>
Public Sub InvertWithPivotThreshold(ByRef p As Integer, ByRef n As Integer, ByRef ncol As Integer, ByRef g As Double(,), ByRef work1 As Double, ByRef tol As Double)
    Dim work2 As Double
    Dim ir, jc As Integer
    ' The comparison is strict and uses the current diagonal, so a pivot exactly equal to tol is
    ' rejected.
    If (g(p, p) > tol) Then
        ' pivot element g(p,p)
        work1 = g(p, p)
        For ir = 1 To ncol
            g(p, ir) = g(p, ir) / work1
        Next ir
        For ir = 1 To n
            If (ir <> p) Then
                work2 = g(ir, p)
                For jc = 1 To ncol
                    ' At jc = p this leaves 0, because g(p,p) is already 1; the next line
                    ' overwrites that entry with -work2/work1.
                    g(ir, jc) = g(ir, jc) - g(p, jc) * work2
                Next jc
                g(ir, p) = -work2 / work1
            End If
        Next ir
        g(p, p) = 1.0 / work1
    Else
        ' set pivot element 0
        work1 = 0.0
        ' Rejected pivot: row p and column p are cleared. They stay zero under later sweeps on
        ' other pivots, because the work2 read from column p is then 0.
        For jc = 1 To n
            g(jc, p) = 0.0
        Next jc
        For jc = 1 To ncol
            g(p, jc) = 0.0
        Next jc
    End If
End Sub

'================================================================================
' Subroutine   : SparseInvertWithPivot
'--------------------------------------------------------------------------------
' Description  : carries out the Gauss-Jordan transformation with a pivot at
'                position ( p,p ) on a matrix whose rows carry index sets of
'                their nonzero columns in ist. Each later row k is swept as
'                follows:
'
'                g( k,j ) = g( k,j ) - g( k,p ) * g( p,j ) / g( p,p )   for j <> p
'                g( k,p ) = -g( k,p ) / g( p,p )
'                g( p,p ) = 1 / g( p,p )
'=================================================================================
Public Sub SparseInvertWithPivot(ByRef p As Integer, ByRef n As Integer, ByRef ncol As Integer, ByRef g As Double(,), ByRef ist As Integer(,), ByRef diag As Double(), ByRef work1 As Double, ByRef tol As Double)
    ' ist(i,0) holds the number of nonzero columns of row i, and ist(i,1..ist(i,0)) holds their
    ' column numbers. Row p's list drives the scaling and subtraction, so it must be current
    ' before the call. Only rows after p are eliminated.
    Dim work2 As Double
    Dim x2 As Double
    Dim ir, jc, m, r As Integer
    ' tolerance for the pivot element g(p,p)
    If (diag(p) < tol) Then
        ' The threshold is relative. When diag(p) is below tol the bar is tol itself, otherwise
        ' tol scaled by diag(p); for example diag(p) = 200 and tol = 1e-8 give a bar of 2e-6 that
        ' g(p,p) must exceed.
        x2 = tol
    Else
        x2 = diag(p) * tol
    End If
    If (g(p, p) > x2) Then
        ' pivot element g(p,p)
        work1 = g(p, p)
        ' Scaling only the listed columns is enough because the unlisted entries of row p are
        ' zero. If p is listed, g(p,p) becomes 1 here and is replaced by 1/work1 at the end.
        r = ist(p, 0)
        For jc = 1 To r
            m = ist(p, jc)
            g(p, m) = g(p, m) / work1
        Next jc
        For ir = p + 1 To n
            If (ir <> p) Then
                work2 = g(ir, p)
                ' A row with zero in column p needs no change and keeps its index list as it is.
                If (work2 <> 0.0) Then
                    r = ist(p, 0)
                    For jc = 1 To r
                        m = ist(p, jc)
                        ' For m = p this yields g(ir,p) - 1*work2 = 0 when p is listed, and the
                        ' next line sets that entry to -work2/work1 in any case.
                        g(ir, m) = g(ir, m) - g(p, m) * work2
                    Next jc
                    g(ir, p) = -work2 / work1
                    ' recompute index set of row ir
                    r = 0
                    ' The list is rebuilt by scanning all ncol columns in increasing order,
                    ' because the subtraction can create new nonzeros and cancel old ones; ist
                    ' needs room for ncol entries per row.
                    For m = 1 To ncol
                        If (g(ir, m) <> 0.0) Then
                            r = r + 1
                            ist(ir, r) = m
                        End If
                    Next m
                    ist(ir, 0) = r
                End If
            End If
        Next ir
        g(p, p) = 1.0 / work1
    Else
        ' set pivot element 0
        work1 = 0.0
        ' A rejected pivot empties row p, column p and its index list, and work1 = 0 reports the
        ' rejection.
        For ir = 1 To n
            g(ir, p) = 0.0
        Next ir
        For jc = 1 To ncol
            g(p, jc) = 0.0
        Next jc
        ist(p, 0) = 0
    End If
End Sub

Public Sub ComputeTensorContraction(ByRef mode As Integer, ByRef first As Integer, ByRef last As Integer, ByRef nOut As Integer, ByRef nIn As Integer, ByRef a As Double(,), ByRef t As Double(,,), ByRef result As Double(,,))
    ' For each slice k from first to last, result(k,·,·) = a·t(k,·,·)·aᵀ, with a of size nOut×nIn
    ' and each slice of t nIn×nIn. ReDim without Preserve zeroes result, which the accumulation
    ' relies on, and slices below first remain zero.
    ReDim result(last, nOut, nOut)
    Dim k, r, c, u, v As Integer
    For k = first To last
        For r = 1 To nOut
            For c = 1 To nOut
                For u = 1 To nIn
                    For v = 1 To nIn
                        result(k, r, c) = result(k, r, c) + a(r, u) * a(c, v) * t(k, u, v)
                    Next v
                Next u
            Next c
        Next r
    Next k
    If (mode = 1) Then
        ' With mode = 1, t is reallocated to nOut×nOut per slice, which clears it, so after the
        ' copy only the slices first..last hold data and result is shrunk. Any other mode leaves t
        ' as it was.
        ReDim t(last, nOut, nOut)
        For k = first To last
            For r = 1 To nOut
                For c = 1 To nOut
                    t(k, r, c) = result(k, r, c)
                Next c
            Next r
        Next k
        ReDim result(0, 0, 0)
    End If
End Sub

''' <summary>
''' q = x(k,·)·m·x(k,·)ᵀ, where m starts as slice k of t and is then passed to
''' MatrixPrinter.InvertGaussJordan. Working on a copy keeps t out of that call. An n below 1 gives
''' q = 0 without reading the arrays.
''' </summary>
Public Sub QuadraticFormTensor(ByRef n As Integer, ByRef k As Integer, ByRef x As Double(,), ByRef t As Double(,,), ByRef q As Double)
    q = 0.0
    If (n < 1) Then
        q = 0.0
        Return
    End If
    Dim m(n, n) As Double
    Dim det As Double
    Dim r, c As Integer
    For r = 1 To n
        For c = 1 To n
            m(r, c) = t(k, r, c)
        Next c
    Next r
    Call MatrixPrinter.InvertGaussJordan(m, n, det, ReportSettings.Tolerance)
    For r = 1 To n
        For c = 1 To n
            q = q + x(k, r) * x(k, c) * m(r, c)
        Next c
    Next r
End Sub

''' <summary>
''' Same computation as QuadraticFormTensor, for a plain vector x and matrix a. The matrix is copied
''' into m so that MatrixPrinter.InvertGaussJordan never receives a, and q sums x(r)·x(c)·m(r,c)
''' over all pairs.
''' </summary>
Public Sub QuadraticFormVector(ByRef n As Integer, ByRef x As Double(), ByRef a As Double(,), ByRef q As Double)
    q = 0.0
    If (n < 1) Then
        q = 0.0
        Return
    End If
    Dim m(n, n) As Double
    Dim det As Double
    Dim r, c As Integer
    For r = 1 To n
        For c = 1 To n
            m(r, c) = a(r, c)
        Next c
    Next r
    Call MatrixPrinter.InvertGaussJordan(m, n, det, ReportSettings.Tolerance)
    For r = 1 To n
        For c = 1 To n
            q = q + x(r) * x(c) * m(r, c)
        Next c
    Next r
End Sub

''' <summary>
''' mode 0 gives a·v, where v has nCols entries and result has nRows. mode 1 gives aᵀ·v, where v has
''' nRows entries and result has nCols. mode 2 gives the scalar vᵀ·a·v in result(1) for a square a
''' of order nRows, ignoring nCols. Any other mode leaves result exactly as it was passed in, and
''' each ReDim zeroes result so that the sums start from 0.
''' </summary>
Public Sub MultiplyByMode(ByRef mode As Integer, ByRef nRows As Integer, ByRef nCols As Integer, ByRef a As Double(,), ByRef v As Double(), ByRef result As Double())
    Dim r, c As Integer
    Select Case mode
        Case 0
            ReDim result(nRows)
            For r = 1 To nRows
                For c = 1 To nCols
                    result(r) = result(r) + a(r, c) * v(c)
                Next c
            Next r
        Case 1
            ReDim result(nCols)
            For r = 1 To nCols
                For c = 1 To nRows
                    result(r) = result(r) + a(c, r) * v(c)
                Next c
            Next r
        Case 2
            ReDim result(1)
            Dim s As Double = 0.0
            For r = 1 To nRows
                For c = 1 To nRows
                    s += v(r) * v(c) * a(r, c)
                Next c
            Next r
            result(1) = s
    End Select
End Sub

''' <summary>
''' Each eigenvalue above tol is replaced by its reciprocal, and a is rebuilt as the sum of
''' vals(x)·vecs(·,x)·vecs(·,x)ᵀ, which is the inverse when every eigenvalue passes. Values at or
''' below tol are used as they are. det is the product of the values actually used. Example:
''' eigenvalues 4 and 0.5 with tol 1e-8 become 0.25 and 2, so det = 0.5.
''' </summary>
Public Sub InvertByEigenvalues(ByRef a As Double(,), ByRef n As Integer, ByRef det As Double, ByRef tol As Double)
    Dim vals(n) As Double
    Dim vecs(n, n) As Double
    Dim k, r, c, x As Integer
    Call MatrixPrinter.EigenDecompose(n, 1, a, vals, vecs)
    det = 1.0
    For k = 1 To n
        If (vals(k) > tol) Then
            vals(k) = 1.0 / vals(k)
        End If
        det = det * vals(k)
    Next k
    For r = 1 To n
        For c = 1 To n
            ' a can be overwritten in place because only vals and vecs are read from here on.
            a(r, c) = 0.0
            For x = 1 To n
                a(r, c) = a(r, c) + vals(x) * vecs(r, x) * vecs(c, x)
            Next x
        Next c
    Next r
End Sub

''' <summary>
''' Copies a into result, factors it with TensorBuilder.CholeskyFactor into chol, inverts the upper
''' triangle of chol with InvertSymmetricMatrix, and then forms result from that inverted triangle
''' times its own transpose. det and rank come straight from the factorization.
''' </summary>
Public Sub ComputeGramMatrix(ByRef n As Integer, ByRef a As Double(,), ByRef result As Double(,), ByRef tol As Double, ByRef det As Double)
    ReDim result(n, n)
    Dim rank As Integer
    Dim work As Double
    Dim info, r, c, k As Integer
    Dim chol(,) As Double
    Call MatrixPrinter.CopySubmatrix(1, n, 1, n, a, result, 0)
    Call TensorBuilder.CholeskyFactor(n, result, chol, tol, work, det, rank)
    Call InvertSymmetricMatrix(n, chol, 1, tol, info)
    ' The second ReDim clears result, which was handed to the factorization, so the product below
    ' accumulates from zero.
    ReDim result(n, n)
    For r = 1 To n
        For c = r To n
            ' k starts at c, since c ≥ r and only entries on or above the diagonal of chol enter;
            ' the lower half of result is filled by mirroring.
            For k = c To n
                result(r, c) = result(r, c) + chol(r, k) * chol(c, k)
            Next k
            result(c, r) = result(r, c)
        Next c
    Next r
End Sub

''' <summary>
''' Sweeps pivots 1..n in order on a copy of a. The index lists in ist (the count in ist(i,0),
''' followed by the column numbers) limit the work to the nonzero columns of the pivot row. The rows
''' updated are taken from row p's own list, so column p is eliminated only in rows whose index
''' appears in that list. Rejected pivots are counted in nZero.
''' </summary>
Public Sub InvertSparseMatrix(ByRef a As Double(,), ByRef inv As Double(,), ByRef ist As Integer(,), ByRef n As Integer, ByRef det As Double, ByRef nZero As Integer, ByRef tol As Double)
    ReDim inv(n, n)
    Dim col, k As Integer
    Dim cnt As Short
    Dim y, r As Integer
    Dim limit, pivot As Double
    Dim p As Integer
    Dim w As Double
    Call MatrixPrinter.CopySubmatrix(1, n, 1, n, a, inv, 0)
    nZero = 0
    det = 1.0
    For p = 1 To n
        ' AppHelpers.Tick is called once every 100 pivots, at p = 100, 200 and so on.
        If (p Mod 100 = 0) Then
            Call AppHelpers.Tick()
        End If
        pivot = inv(p, p)
        ' The threshold is relative to the original diagonal a(p,p). For a(p,p) ≥ tol the pivot
        ' must exceed tol·a(p,p), for example 5e-7 for a(p,p) = 50 and tol = 1e-8; otherwise it
        ' must exceed tol.
        If (a(p, p) < tol) Then
            limit = tol
        Else
            limit = tol * a(p, p)
        End If
        If (pivot > limit) Then
            ' Setting inv(p,p) to 1 before the division means that, when p is in its own list, the
            ' loop leaves 1/pivot there.
            inv(p, p) = 1.0
            r = ist(p, 0)
            For k = 1 To r
                col = ist(p, k)
                inv(p, col) = inv(p, col) / pivot
            Next k
            r = ist(p, 0)
            ' The count is saved in cnt because r is reused below to rebuild the lists of other
            ' rows; CShort raises an overflow for a count above 32767.
            cnt = CShort(r)
            For k = 1 To cnt
                col = ist(p, k)
                If (col <> p) Then
                    w = inv(col, p)
                    If (w <> 0.0) Then
                        ' Zeroing inv(col,p) first makes the subtraction at y = p leave -w times
                        ' inv(p,p) there, and inv(p,p) already holds 1/pivot at this point.
                        inv(col, p) = 0.0
                        For y = 1 To n
                            inv(col, y) = inv(col, y) - inv(p, y) * w
                        Next y
                        ' recompute index set of row col
                        r = 0
                        ' The rebuilt list is in increasing column order and may grow or shrink
                        ' after fill-in or cancellation; ist needs room for n entries per row.
                        For y = 1 To n
                            If (inv(col, y) <> 0.0) Then
                                r = r + 1
                                ist(col, r) = y
                            End If
                        Next y
                        ist(col, 0) = r
                    End If
                End If
            Next k
        Else
            nZero = nZero + 1
            ' Rejected pivot: row and column p are cleared and the list is emptied, so later
            ' pivots find no nonzeros for p.
            For col = 1 To n
                inv(p, col) = 0.0
                inv(col, p) = 0.0
            Next col
            ist(p, 0) = 0
        End If
    Next p
End Sub

''' <summary>
''' Inverts a by elimination on the augmented matrix [a | I] with partial pivoting, returning the
''' inverse in inv and the determinant in det. A pivot of magnitude at or below eps = 1e-10 counts
''' as zero: its row and column are cleared in both halves, and det gets no factor from it.
''' </summary>
Public Sub SolveLinearSystem(ByRef a As Double(,), ByRef inv As Double(,), ByRef n As Integer, ByRef det As Double)
    Dim eps As Double = 0.0000000001
    Dim col, pc, c As Integer
    Dim maxVal As Double
    Dim aug(,), check(,) As Double
    Dim n2 As Integer = n + n
    ReDim aug(n, n2)
    Dim sign As Integer
    sign = 0
    Dim pivot As Double
    Dim r, k, row, best As Integer
    Dim t, work As Double
    For r = 1 To n
        ' The identity goes into columns n+1..2n. Every row operation is applied across all 2n
        ' columns, so that block ends up holding the inverse.
        aug(r, r + n) = 1.0
        For col = 1 To n
            aug(r, col) = a(r, col)
        Next col
    Next r
    det = 1.0
    ' For n = 1 the bound is 1, so the single row is still handled. Otherwise rows 1..n-1 are
    ' eliminated here, and the last row is finished inside the loop.
    For k = 1 To If(n = 1, 1, n - 1)
        pc = k
        ' Partial pivoting takes the row with the largest magnitude in column k, from row k down,
        ' as the pivot row. On ties the earliest such row is kept because the comparison is
        ' strict.
        maxVal = Math.Abs(aug(k, pc))
        best = k
        For r = k + 1 To n
            t = Math.Abs(aug(r, pc))
            If (t > maxVal) Then
                maxVal = t
                best = r
            End If
        Next r
        If (best <> k) Then
            For c = pc To n2
                ' Entries of rows best and k from column pc onward are passed in pairs to
                ' MathHelper.OrderLimits; the earlier columns are already zero in both rows. Each
                ' exchange toggles sign, which records whether the count is odd for det.
                Call MathHelper.OrderLimits(aug(best, c), aug(k, c))
            Next c
            If (sign = 0) Then
                sign = 1
            Else
                sign = 0
            End If
        End If
        pivot = aug(k, pc)
        ' Elimination clears only the entries below the pivot, and then the pivot row is
        ' normalized to 1; entries above are cleared later by back substitution.
        If (Math.Abs(pivot) > eps) Then
            det = det * pivot
            For row = k + 1 To n
                t = aug(row, pc) / pivot
                For c = pc To n2
                    work = aug(k, c) * t
                    aug(row, c) = aug(row, c) - work
                Next c
            Next row
            For c = pc To n2
                aug(k, c) = aug(k, c) / pivot
            Next c
        Else
            ' For a near-zero pivot, row k, column k of the left block and column k+n of the right
            ' block are zeroed, so later steps read zeros there.
            For c = 1 To n2
                aug(k, c) = 0.0
                If (c <= n) Then
                    aug(c, k) = 0.0
                    aug(c, k + n) = 0.0
                End If
            Next c
        End If
        ' last row
        If (k >= n - 1) Then
            ' Assigning k = n ends the For loop after this pass, because the bound is n-1 (or 1
            ' when n = 1). With n = 3, for example, the test holds at k = 2, row 3 is normalized
            ' here, and the loop stops.
            k = n
            pc = n
            pivot = aug(k, pc)
            If (Math.Abs(pivot) > eps) Then
                det = det * pivot
                For c = pc To n2
                    aug(k, c) = aug(k, c) / pivot
                Next c
            Else
                For c = 1 To n2
                    aug(k, c) = 0.0
                    If (c <= n) Then
                        aug(c, k) = 0.0
                        aug(c, k + n) = 0.0
                    End If
                Next c
            End If
        End If
    Next k
    ' An odd number of row exchanges flips the sign of the product of pivots.
    If (sign = 1) Then
        det = -det
    End If
    ' back substitution
    For k = n To 2 Step -1
        ' Back substitution clears the entries above each diagonal. Every row is already
        ' normalized, so pivot is 1 unless the row was cleared, and a cleared column is skipped.
        pc = k
        pivot = aug(k, pc)
        If (Math.Abs(pivot) > eps) Then
            For row = k - 1 To 1 Step -1
                t = aug(row, pc) / pivot
                For c = pc To n2
                    work = aug(k, c) * t
                    aug(row, c) = aug(row, c) - work
                Next c
            Next row
        End If
    Next k
    ' inv is given 2n columns, but only the first n are filled.
    ReDim inv(n, n2)
    For r = 1 To n
        ' The row swaps were applied to the right-hand block too, so row r goes to row r of inv.
        For col = 1 To n
            inv(r, col) = aug(r, col + n)
        Next col
    Next r
    Call MatrixPrinter.MultiplyMatricesTransposed(0, n, n, n, a, inv, check)
End Sub

''' <summary>
''' Inverts in place the triangle of a chosen by upper, column by column, using the columns already
''' inverted. A nonzero upper selects the upper triangle, processed left to right; zero selects the
''' lower triangle, processed right to left. A diagonal at or below tol (strictly below tol in the
''' lower case) zeroes its whole row and column, and info stays 0. Example, upper [[2,1],[0,4]]:
''' a(1,1) = 0.5, a(2,2) = 0.25, and a(1,2) = -0.25·(0.5·1) = -0.125.
''' </summary>
Public Sub InvertSymmetricMatrix(ByRef n As Integer, ByRef a As Double(,), ByRef upper As Integer, ByRef tol As Double, ByRef info As Integer)
    info = 0
    Dim neg As Double
    Dim k, c, r, last, first As Integer
    Dim work(n) As Double
    Dim s As Double
    If (upper <> 0) Then
        For r = 1 To n
            If (a(r, r) <= tol) Then
                For c = 1 To n
                    a(c, r) = 0.0
                Next c
                For c = 1 To n
                    a(r, c) = 0.0
                Next c
            Else
                a(r, r) = 1.0 / a(r, r)
                neg = -a(r, r)
                If (r > 1) Then
                    last = r - 1
                    For c = 1 To last
                        ' work keeps the original column above the diagonal, because the loop
                        ' below overwrites a(k,r) while larger k still need the original values.
                        work(c) = a(c, r)
                    Next c
                    For k = 1 To r - 1
                        If (k < r - 1) Then
                            s = 0.0
                            For c = k + 1 To last
                                s += a(k, c) * work(c)
                            Next c
                        Else
                            s = 0.0
                        End If
                        ' a(k,r) sums row k of the already inverted leading block times the
                        ' original column. Multiplying by neg, the negative reciprocal of the
                        ' original diagonal, then completes column r of the inverse.
                        a(k, r) = s + a(k, k) * work(k)
                    Next k
                    For c = 1 To last
                        a(c, r) = neg * a(c, r)
                    Next c
                End If
            End If
        Next r
    Else
        ' The lower case runs from the last column backward, so the trailing block that the column
        ' is multiplied by is already inverted.
        For r = n To 1 Step -1
            If (a(r, r) < tol) Then
                For c = 1 To n
                    a(c, r) = 0.0
                Next c
                For c = 1 To n
                    a(r, c) = 0.0
                Next c
            Else
                a(r, r) = 1.0 / a(r, r)
                neg = -a(r, r)
                If (r < n) Then
                    first = r + 1
                    For c = first To n
                        work(c) = a(c, r)
                    Next c
                    For k = r + 1 To n
                        If (k > r + 1) Then
                            s = 0.0
                            For c = first To k - 1
                                s += a(k, c) * work(c)
                            Next c
                        Else
                            s = 0.0
                        End If
                        a(k, r) = s + a(k, k) * work(k)
                    Next k
                    For c = first To n
                        a(c, r) = neg * a(c, r)
                    Next c
                End If
            End If
        Next r
    End If
End Sub

''' <summary>
''' Orders 1 to 3 use closed forms; the 3×3 form is the rule of Sarrus with six triple products.
''' Larger n multiply the diagonal of the LU factors by the ±1 that ComputeLuDecomposition leaves in
''' det. A row of all zeros gives det 0. A zero pivot was replaced by ReportSettings.Tolerance
''' during factorization, so it gives a small nonzero det instead. n = 0 goes to the LU branch,
''' whose empty loops leave det = 1.
''' </summary>
Public Sub ComputeDeterminant(ByRef n As Integer, ByRef a As Double(,), ByRef det As Double)
    Dim lu(,) As Double
    Dim info As Integer
    Select Case n
        Case 1
            det = a(1, 1)
        Case 2
            det = a(1, 1) * a(2, 2) - a(1, 2) * a(2, 1)
        Case 3
            det = a(1, 1) * a(2, 2) * a(3, 3)
            det = det + a(2, 1) * a(3, 2) * a(1, 3)
            det = det + a(3, 1) * a(1, 2) * a(2, 3)
            det = det - a(3, 1) * a(2, 2) * a(1, 3)
            det = det - a(2, 1) * a(1, 2) * a(3, 3)
            det = det - a(1, 1) * a(3, 2) * a(2, 3)
        Case Else
            Call ComputeLuDecomposition(n, a, lu, det, info)
            If (info = 0) Then
                Dim k As Integer
                For k = 1 To n
                    det = det * lu(k, k)
                Next k
            Else
                det = 0.0
            End If
    End Select
End Sub

''' <summary>
''' For each group k with counts(k) &gt; 0, the median of sorted(k,1..counts(k)) is the mean of the
''' entries at positions lo and hi. The values must already be in order, because nothing is sorted
''' here. Empty groups keep the 0 set by ReDim.
''' </summary>
Public Sub ComputeQuantilesFromOne(ByRef n As Integer, ByRef counts As Integer(), ByRef sorted As Double(,), ByRef medians As Double())
    ReDim medians(n)
    Dim lo, hi As Integer
    Dim half, k As Integer
    For k = 1 To n
        If (counts(k) > 0) Then
            Select Case counts(k)
                Case 1
                    lo = 1
                    hi = 1
                Case 2
                    lo = 1
                    hi = 2
                Case Else
                    ' half = floor(count/2), and the remainder test separates even counts from odd
                    ' ones. An even count (remainder 0) uses the middle positions half and half+1;
                    ' an odd count (remainder 0.5) uses position half+1 twice. For example, 4
                    ' values use positions 2 and 3, and 5 values use position 3.
                    half = CInt(Int(counts(k) / 2.0))
                    If (counts(k) / 2.0 - half < 0.3) Then
                        lo = half
                        hi = lo + 1
                    Else
                        lo = half + 1
                        hi = lo
                    End If
            End Select
            medians(k) = (sorted(k, lo) + sorted(k, hi)) / 2.0
        End If
    Next k
End Sub

''' <summary>
''' Same median rule as ComputeQuantilesFromOne, but groups run from 0 to n, so counts and sorted
''' need a row 0; values within a group still start at position 1.
''' </summary>
Public Sub ComputeQuantilesFromZero(ByRef n As Integer, ByRef counts As Integer(), ByRef sorted As Double(,), ByRef medians As Double())
    ReDim medians(n)
    Dim lo, hi As Integer
    Dim half, k As Integer
    For k = 0 To n
        If (counts(k) > 0) Then
            Select Case counts(k)
                Case 1
                    lo = 1
                    hi = 1
                Case 2
                    lo = 1
                    hi = 2
                Case Else
                    half = CInt(Int(counts(k) / 2.0))
                    If (counts(k) / 2.0 - half < 0.3) Then
                        lo = half
                        hi = lo + 1
                    Else
                        lo = half + 1
                        hi = lo
                    End If
            End Select
            medians(k) = (sorted(k, lo) + sorted(k, hi)) / 2.0
        End If
    Next k
End Sub

''' <summary>
''' For each group k from 0 to n, the median is found as in ComputeQuantilesFromZero, and the
''' quartiles by linear interpolation at positions 0.25·(count+1) and 0.75·(count+1), with iqr = q3
''' - q1. medians, q1 and q3 are reallocated here, but iqr is written as passed, so the caller must
''' size it to at least n.
''' </summary>
Public Sub ComputeQuantileBounds(ByRef n As Integer, ByRef counts As Integer(), ByRef sorted As Double(,), ByRef medians As Double(), ByRef iqr As Double(), ByRef q1 As Double(), ByRef q3 As Double())
    ReDim medians(n)
    ReDim q1(n)
    ReDim q3(n)
    Dim frac, lower, upper As Double
    Dim il, iu, lo, hi As Integer
    Dim half As Integer
    Dim pos, lowQ, highQ As Double
    Dim k As Integer
    For k = 0 To n
        If (counts(k) > 0) Then
            Select Case counts(k)
                Case 1
                    lo = 1
                    hi = 1
                Case 2
                    lo = 1
                    hi = 2
                Case Else
                    half = CInt(Int(counts(k) / 2.0))
                    If (counts(k) / 2.0 - half < 0.3) Then
                        lo = half
                        hi = lo + 1
                    Else
                        lo = half + 1
                        hi = lo
                    End If
            End Select
            medians(k) = (sorted(k, lo) + sorted(k, hi)) / 2.0
            ' lower quartile
            pos = 0.25 * (counts(k) + 1)
            ' The position is capped at count, truncated for the lower index and raised to at
            ' least 1. With 4 values, q1 is at position 1.25, giving 0.75·x1 + 0.25·x2, and q3 is
            ' at position 3.75, giving 0.25·x3 + 0.75·x4.
            If (pos > counts(k)) Then
                pos = counts(k)
            End If
            lower = Fix(pos)
            If (lower < 1.0) Then
                lower = 1.0
                upper = 1.0
            Else
                upper = lower + 1.0
                If (upper > counts(k)) Then
                    upper = counts(k)
                End If
            End If
            il = CInt(lower)
            iu = CInt(upper)
            frac = pos - lower
            ' frac is negative only after lower was raised to 1 for a position below 1. Clamping
            ' it to 0 takes the first value unweighted, so a single value gives q1 = q3 = x1.
            If (frac < 0.0) Then
                frac = 0.0
            End If
            lowQ = (1.0 - frac) * sorted(k, il) + frac * sorted(k, iu)
            q1(k) = lowQ
            ' upper quartile
            pos = 0.75 * (counts(k) + 1)
            ' With 7 values this position is exactly 6, so frac is 0 and q3 = x6.
            If (pos > counts(k)) Then
                pos = counts(k)
            End If
            lower = Fix(pos)
            If (lower < 1.0) Then
                lower = 1.0
                upper = 1.0
            Else
                upper = lower + 1.0
                If (upper > counts(k)) Then
                    upper = counts(k)
                End If
            End If
            il = CInt(lower)
            iu = CInt(upper)
            frac = pos - lower
            If (frac < 0.0) Then
                frac = 0.0
            End If
            highQ = (1.0 - frac) * sorted(k, il) + frac * sorted(k, iu)
            q3(k) = highQ
            iqr(k) = highQ - lowQ
        End If
    Next k
End Sub

''' <summary>
''' Decomposes a matrix with nRows ≥ nCols as u·diag(w)·vᵀ. The steps are Householder reduction to
''' bidiagonal form, accumulation of the right and left transformations into v and u, iterative
''' diagonalization with shifts, and a final reordering. u, w and v must already be sized by the
''' caller. info is 2 when nRows &lt; nCols, with nothing computed; 1 when a singular value fails to
''' converge within 30 iterations; otherwise 0.
''' </summary>
Public Sub ComputeSingularValueDecomposition(ByRef a As Double(,), ByRef nRows As Integer, ByRef nCols As Integer, ByRef u As Double(,), ByRef w As Double(), ByRef v As Double(,), ByRef fillValue As Double, ByRef info As Integer)
    Dim l, nm As Integer
    Dim anorm, c, f, g, sg, h As Double
    Dim i As Integer
    Dim idx(nCols) As Integer
    Dim its, j, jj, k, mn As Integer
    Dim rv1() As Double
    Dim s, scale As Double
    Dim temp(nRows, nCols) As Double
    Dim doRotation As Boolean
    If (nRows < nCols) Then
        info = 2
        Return
    End If
    Dim x, y, z As Double
    ' Zero entries of a are replaced by fillValue in the working copy u, so the decomposition is
    ' of that filled matrix, and a itself is not written.
    For i = 1 To nRows
        For j = 1 To nCols
            If (a(i, j) <> 0.0) Then
                u(i, j) = a(i, j)
            Else
                u(i, j) = fillValue
            End If
        Next j
    Next i
    info = 0
    ReDim rv1(nCols)
    g = 0.0
    scale = 0.0
    anorm = 0.0
    ' Householder reduction to bidiagonal form
    For i = 1 To nCols
        l = i + 1
        ' rv1 collects the superdiagonal of the bidiagonal form, one step behind; rv1(1) comes out
        ' 0 because scale and g start at 0.
        rv1(i) = scale * g
        g = 0.0
        s = 0.0
        scale = 0.0
        If (i <= nRows) Then
            For k = i To nRows
                scale += Math.Abs(u(k, i))
            Next k
            ' The column below the diagonal is divided by the sum of its magnitudes before the
            ' Householder vector is formed, which keeps the squares in range. An all-zero column
            ' skips the reflection and leaves w(i) at 0.
            If (scale <> 0.0) Then
                For k = i To nRows
                    u(k, i) = u(k, i) / scale
                    s += u(k, i) * u(k, i)
                Next k
                f = u(i, i)
                g = Math.Sqrt(s)
                ' g takes the sign opposite to f, so f - g adds magnitudes instead of cancelling
                ' them.
                g = -Math.Sign(f) * g
                h = f * g - s
                u(i, i) = f - g
                For j = l To nCols
                    s = 0.0
                    For k = i To nRows
                        s += u(k, i) * u(k, j)
                    Next k
                    f = s / h
                    For k = i To nRows
                        u(k, j) = u(k, j) + f * u(k, i)
                    Next k
                Next j
                For k = i To nRows
                    u(k, i) = scale * u(k, i)
                Next k
            End If
        End If
        w(i) = scale * g
        g = 0.0
        s = 0.0
        scale = 0.0
        ' The same kind of reflection is applied to row i, right of the superdiagonal, and is
        ' skipped for the last column.
        If (i <= nRows And Not (i = nCols)) Then
            For k = l To nCols
                scale += Math.Abs(u(i, k))
            Next k
            If (scale <> 0.0) Then
                For k = l To nCols
                    u(i, k) = u(i, k) / scale
                    s += u(i, k) * u(i, k)
                Next k
                f = u(i, l)
                g = Math.Sqrt(s)
                g = -Math.Sign(f) * g
                h = f * g - s
                u(i, l) = f - g
                For k = l To nCols
                    rv1(k) = u(i, k) / h
                Next k
                For j = l To nRows
                    s = 0.0
                    For k = l To nCols
                        s += u(j, k) * u(i, k)
                    Next k
                    For k = l To nCols
                        u(j, k) = u(j, k) + s * rv1(k)
                    Next k
                Next j
                For k = l To nCols
                    u(i, k) = scale * u(i, k)
                Next k
            End If
        End If
        ' anorm keeps the largest |w(i)| + |rv1(i)|, the scale against which later values are
        ' judged negligible.
        If (Math.Abs(w(i)) + Math.Abs(rv1(i)) > anorm) Then
            anorm = Math.Abs(w(i)) + Math.Abs(rv1(i))
        End If
    Next i
    ' accumulation of right-hand transformations
    For i = nCols To 1 Step -1
        ' Builds v from the row reflections stored in u, working from the last column back. g and
        ' l hold the values left by column i+1.
        If (i < nCols) Then
            If (g <> 0.0) Then
                For j = l To nCols
                    v(j, i) = u(i, j) / u(i, l) / g
                Next j
                For j = l To nCols
                    s = 0.0
                    For k = l To nCols
                        s += u(i, k) * v(k, j)
                    Next k
                    For k = l To nCols
                        v(k, j) = v(k, j) + s * v(k, i)
                    Next k
                Next j
            End If
            For j = l To nCols
                v(i, j) = 0.0
                v(j, i) = 0.0
            Next j
        End If
        v(i, i) = 1.0
        g = rv1(i)
        l = i
    Next i
    ' accumulation of left-hand transformations
    If (nRows < nCols) Then
        mn = nRows
    Else
        mn = nCols
    End If
    ' Builds u in place from the stored column reflections, again from the last one back. A zero
    ' w(i) zeroes column i from the diagonal down, and the diagonal entry then still becomes 1.
    For i = mn To 1 Step -1
        l = i + 1
        g = w(i)
        For j = l To nCols
            u(i, j) = 0.0
        Next j
        If (g <> 0.0) Then
            g = 1.0 / g
            For j = l To nCols
                s = 0.0
                For k = l To nRows
                    s += u(k, i) * u(k, j)
                Next k
                f = s / u(i, i) * g
                For k = i To nRows
                    u(k, j) = u(k, j) + f * u(k, i)
                Next k
            Next j
            For j = i To nRows
                u(j, i) = u(j, i) * g
            Next j
        Else
            For j = i To nRows
                u(j, i) = 0.0
            Next j
        End If
        u(i, i) = u(i, i) + 1.0
    Next i
    ' diagonalization of the bidiagonal form
    For k = nCols To 1 Step -1
        ' Each singular value k, starting from the last, is iterated until its superdiagonal entry
        ' is negligible. A test of the form |x| + anorm = anorm treats x as zero when adding it
        ' does not change anorm in floating point.
        its = 1
        Do
            doRotation = True
            ' Searches downward for a split. A negligible rv1(l) means the block l..k is already
            ' separated, while a negligible w(l-1) requires the rotations below to zero rv1 first.
            ' Because rv1(1) is 0 after the reduction, the search ends at l = 1 at the latest.
            For l = k To 1 Step -1
                nm = l - 1
                If (Math.Abs(rv1(l)) + anorm = anorm) Then
                    doRotation = False
                    Exit For
                End If
                If (Math.Abs(w(nm)) + anorm = anorm) Then Exit For
            Next l
            ' Cancels the superdiagonal from l to k with Givens rotations, applying each one to
            ' columns nm and i of u.
            If doRotation Then
                c = 0.0
                s = 1.0
                For i = l To k
                    f = s * rv1(i)
                    rv1(i) = c * rv1(i)
                    If (Math.Abs(f) + anorm <> anorm) Then
                        g = w(i)
                        h = Math.Sqrt(f * f + g * g)
                        w(i) = h
                        h = 1.0 / h
                        c = g * h
                        s = -(f * h)
                        For j = 1 To nRows
                            y = u(j, nm)
                            z = u(j, i)
                            u(j, nm) = y * c + z * s
                            u(j, i) = -(y * s) + z * c
                        Next j
                    End If
                Next i
            End If
            z = w(k)
            ' l = k means w(k) has converged. A negative value is made positive by negating column
            ' k of v, which leaves the product unchanged.
            If (l = k) Then
                ' convergence; make the singular value nonnegative
                If Not (z < 0.0) Then
                    Exit Do
                End If
                w(k) = -z
                For j = 1 To nCols
                    v(j, k) = -v(j, k)
                Next j
                Exit Do
            End If
            If (its >= 30) Then
                info = 1
                Return
            End If
            ' The shift is computed from the trailing 2×2 block formed by w(k-1), w(k), rv1(k-1)
            ' and rv1(k). The sweep below then chases the bulge from l to k with rotations applied
            ' to v on the right and to u on the left.
            x = w(l)
            nm = k - 1
            y = w(nm)
            g = rv1(nm)
            h = rv1(k)
            f = ((y - z) * (y + z) + (g - h) * (g + h)) / (2.0 * h * y)
            g = Math.Sqrt(f * f + 1.0)
            sg = Math.Sign(f) * Math.Abs(g)
            f = ((x - z) * (x + z) + h * (y / (f + sg) - h)) / x
            c = 1.0
            s = 1.0
            For j = l To nm
                i = j + 1
                g = rv1(i)
                y = w(i)
                h = s * g
                g = c * g
                z = Math.Sqrt(f * f + h * h)
                rv1(j) = z
                c = f / z
                s = h / z
                f = x * c + g * s
                g = -(x * s) + g * c
                h = y * s
                y *= c
                For jj = 1 To nCols
                    x = v(jj, j)
                    z = v(jj, i)
                    v(jj, j) = x * c + z * s
                    v(jj, i) = -(x * s) + z * c
                Next jj
                z = Math.Sqrt(f * f + h * h)
                w(j) = z
                ' When z is 0 the rotation angle is arbitrary, and c and s keep the values from
                ' the right-side rotation.
                If (z <> 0.0) Then
                    z = 1.0 / z
                    c = f * z
                    s = h * z
                End If
                f = c * g + s * y
                x = -(s * g) + c * y
                For jj = 1 To nRows
                    y = u(jj, j)
                    z = u(jj, i)
                    u(jj, j) = y * c + z * s
                    u(jj, i) = -(y * s) + z * c
                Next jj
            Next j
            rv1(l) = 0.0
            rv1(k) = f
            w(k) = x
            its = its + 1
        Loop While (its <= 30)
    Next k
    ' sort the singular values in descending order
    Call RankUtilities.SortIndices2(nCols, w, idx)
    ' RankUtilities.SortIndices2 fills idx from w, and idx is read from its last entry to its
    ' first so that w, the columns of v and the columns of u are reordered together. Row 0 of temp
    ' holds the old w, and temp has nRows ≥ nCols rows, enough to hold v.
    For i = 1 To nCols
        temp(0, i) = w(i)
        For j = 1 To nCols
            temp(i, j) = v(i, j)
        Next j
    Next i
    For i = 1 To nCols
        w(i) = temp(0, idx(nCols + 1 - i))
        For j = 1 To nCols
            v(i, j) = temp(i, idx(nCols + 1 - j))
        Next j
    Next i
    For i = 1 To nRows
        For j = 1 To nCols
            temp(i, j) = u(i, idx(nCols + 1 - j))
        Next j
    Next i
    For i = 1 To nRows
        For j = 1 To nCols
            u(i, j) = temp(i, j)
        Next j
    Next i
    ReDim temp(0, 0)
End Sub

''' <summary>
''' Decomposes b and scales each eigenvector column by 1/sqrt of its eigenvalue, zeroing columns
''' whose eigenvalue is at or below tol. It then forms proj = Wᵀ·a·W with that scaled matrix W and
''' returns the eigenvalues of proj in vals, with values below tol set to 0. When every eigenvalue
''' of b exceeds tol, these are the λ of a·x = λ·b·x. Only vals is returned.
''' </summary>
Public Sub ComputeWeightedProjection(ByRef n As Integer, ByRef a As Double(,), ByRef b As Double(,), ByRef vals As Double(), ByRef tol As Double)
    Dim vecs(n, n) As Double
    Dim proj(n, n) As Double
    Dim s As Double
    Dim r, c, p, q, k, l, t As Integer
    Call MatrixPrinter.EigenDecompose(n, 1, b, vals, vecs)
    For r = 1 To n
        For c = 1 To n
            If (vals(c) > tol) Then
                vecs(r, c) = vecs(r, c) / Math.Sqrt(vals(c))
            Else
                vecs(r, c) = 0.0
            End If
        Next c
    Next r
    For p = 1 To n
        ' Only entries with q ≥ p are computed and then mirrored, which equals the full product
        ' when a is symmetric; proj starts at zero from its declaration.
        For q = p To n
            For k = 1 To n
                s = 0.0
                For l = 1 To n
                    s += a(k, l) * vecs(l, q)
                Next l
                proj(p, q) = proj(p, q) + vecs(k, p) * s
            Next k
            proj(q, p) = proj(p, q)
        Next q
    Next p
    Call MatrixPrinter.EigenDecompose(n, 1, proj, vals, vecs)
    For t = 1 To n
        If (vals(t) < tol) Then
            vals(t) = 0.0
        End If
    Next t
End Sub

''' <summary>
''' Crout LU factorization with implicit partial pivoting. lu receives L below the diagonal, with a
''' unit diagonal implied, and U on and above it, in the row order the exchanges leave. No
''' permutation is returned: det carries only the ±1 parity, and callers multiply in the diagonal
''' themselves. info = 1 with an early return means a row of a is entirely zero, and lu then holds
''' the unfactored copy.
''' </summary>
Public Sub ComputeLuDecomposition(ByRef n As Integer, ByRef a As Double(,), ByRef lu As Double(,), ByRef det As Double, ByRef info As Integer)
    ReDim lu(n, n)
    Dim big, dum As Double
    Dim i, imax, j, k As Integer
    Dim sum As Double
    Dim vv() As Double
    For i = 1 To n
        For j = 1 To n
            lu(i, j) = a(i, j)
        Next j
    Next i
    info = 0
    ReDim vv(n)
    det = 1.0
    ' implicit scaling of each row
    For i = 1 To n
        big = 0.0
        For j = 1 To n
            If (Math.Abs(lu(i, j)) > big) Then
                big = Math.Abs(lu(i, j))
            End If
        Next j
        If (big = 0.0) Then
            info = 1
            Return
        End If
        ' vv(i) is 1 over the largest magnitude in row i, so pivot candidates are compared as if
        ' each row were scaled to a maximum of 1. For example, rows [1, 100] and [2, 3] weigh a
        ' first-column candidate as 0.01 and 0.667.
        vv(i) = 1.0 / big
    Next i
    For j = 1 To n
        ' Computes the upper part of column j, the U(i,j) for i < j, from entries already final in
        ' earlier columns.
        For i = 1 To j - 1
            sum = lu(i, j)
            For k = 1 To i - 1
                sum -= lu(i, k) * lu(k, j)
            Next k
            lu(i, j) = sum
        Next i
        big = 0.0
        ' The diagonal entry and those below it are pivot candidates before division; the >= test
        ' picks the last of equally scaled candidates.
        For i = j To n
            sum = lu(i, j)
            For k = 1 To j - 1
                sum -= lu(i, k) * lu(k, j)
            Next k
            lu(i, j) = sum
            dum = vv(i) * Math.Abs(sum)
            If (dum >= big) Then
                imax = i
                big = dum
            End If
        Next i
        If (j <> imax) Then
            For k = 1 To n
                dum = lu(imax, k)
                lu(imax, k) = lu(j, k)
                lu(j, k) = dum
            Next k
            det = -det
            ' Row j's scale moves with its row to position imax; vv(j) is not read again, because
            ' later scans start below j.
            vv(imax) = vv(j)
        End If
        ' A zero pivot is replaced by ReportSettings.Tolerance so that the division below stays
        ' finite, and the factorization continues with that value instead of reporting failure.
        If (lu(j, j) = 0.0) Then
            lu(j, j) = ReportSettings.Tolerance
        End If
        ' Dividing the entries below the pivot turns them into the multipliers of L.
        If (j <> n) Then
            dum = 1.0 / lu(j, j)
            For i = j + 1 To n
                lu(i, j) = lu(i, j) * dum
            Next i
        End If
    Next j
End Sub
End Module
End Namespace
