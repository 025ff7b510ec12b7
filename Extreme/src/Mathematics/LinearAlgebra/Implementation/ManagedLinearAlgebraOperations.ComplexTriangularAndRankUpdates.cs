/*
 * Implements complex triangular multiply and solve kernels and Hermitian and general rank updates,
 * all on column-indexed Array2D storage accessed as a[row, column]. The public
 * TriangularSolveInPlace dispatches on the transpose option to one of four private solvers. The
 * private multiply helpers are chosen by the name suffix in the same way as the solvers. The
 * triangle argument decides which half of the matrix is read or written; entries in the other half
 * are never touched. Every routine overwrites its vector or matrix argument in place and returns
 * immediately when a dimension or alpha makes the operation a no-op.
 */
using Extreme.Collections;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Implementation;
using System;
using System.Linq;

namespace Extreme.Mathematics.LinearAlgebra.Implementation
{
    /// <summary>
    /// Provides common high-performance numerical operations on general
    /// vectors and matrices.
    /// </summary>
    public partial class ManagedLinearAlgebraOperations :
        LinearAlgebraOperations<double, DoubleComplex>,
        ILinearAlgebraOperations<double>, ILinearAlgebraOperations<DoubleComplex>,
        IImplementation, IParallelized
    {
        #region Triangular matrix/vector operations

        /// <summary>
        /// Overwrites x with x[j] = sum over the stored triangle of a[i, j] * x[i], so column j of
        /// a is dotted with x, which is the transposed product; with unit diagonal a[j, j] is never
        /// read and x[j] itself is taken with weight one.
        /// </summary>
        private static void TriangularMultiplyInPlaceNN(MatrixTriangle storageTriangle,
            MatrixDiagonal diag, int n, Array2D<DoubleComplex> a,
            ArraySlice<DoubleComplex> x)
        {
            DoubleComplex x_head;
            if (storageTriangle == MatrixTriangle.Upper)
            {
                // Upper storage walks j downward because x[j] depends only on x[0..j-1], which are
                // still unmodified at that point; walking upward would read already overwritten
                // entries.
                for (int j = n - 1; j >= 0; j--)
                {
                    x_head = x[j];
                    if (diag == MatrixDiagonal.NonUnitDiagonal) x_head *= a[j, j];
                    for (int i = j - 1; i >= 0; i--)
                        x_head += a[i, j] * x[i];
                    x[j] = x_head;
                }
            }
            else
            {
                // Lower storage needs x[j+1..n-1] unmodified, so here j must ascend.
                for (int j = 0; j < n; j++)
                {
                    x_head = x[j];
                    if (diag == MatrixDiagonal.NonUnitDiagonal) x_head *= a[j, j];
                    for (int i = j + 1; i < n; i++)
                        x_head += a[i, j] * x[i];
                    x[j] = x_head;
                }
            }
        }
                                                        
        /// <summary>
        /// Same traversal as TriangularMultiplyInPlaceNN, but the diagonal is conjugated explicitly
        /// and the off-diagonal terms go through ConjugateMultiply, giving the conjugated form of
        /// that product.
        /// </summary>
        private static void TriangularMultiplyInPlaceNC(MatrixTriangle storageTriangle,
            MatrixDiagonal diag, int n, Array2D<DoubleComplex> a,
            ArraySlice<DoubleComplex> x)
        {
            DoubleComplex x_head;
            if (storageTriangle == MatrixTriangle.Upper)
            {
                for (int j = n - 1; j >= 0; j--)
                {
                    x_head = x[j];
                    if (diag == MatrixDiagonal.NonUnitDiagonal) x_head *= a[j, j].Conjugate();
                    for (int i = j - 1; i >= 0; i--)
                        x_head += DoubleComplex.ConjugateMultiply(a[i, j], x[i]);
                    x[j] = x_head;
                }
            }
            else
            {
                for (int j = 0; j < n; j++)
                {
                    x_head = x[j];
                    if (diag == MatrixDiagonal.NonUnitDiagonal) x_head *= a[j, j].Conjugate();
                    for (int i = j + 1; i < n; i++)
                        x_head += DoubleComplex.ConjugateMultiply(a[i, j], x[i]);
                    x[j] = x_head;
                }
            }
        }

        /// <summary>
        /// Chooses the solver from transA: None uses column-oriented substitution, Transpose and
        /// ConjugateTranspose use dot-product substitution, and any other value uses the conjugated
        /// column-oriented solver.
        /// </summary>
        public override void TriangularSolveInPlace(MatrixTriangle storageTriangle, TransposeOperation transA,
            MatrixDiagonal diag, int n, Array2D<DoubleComplex> a, ArraySlice<DoubleComplex> x)
        {
            // With n equal to zero there is nothing to solve and no element of a or x is read.
            if (n == 0) return;
            if (transA == TransposeOperation.None) TriangularSolveInPlaceNN(storageTriangle, diag, n, a, x);
            else if (transA == TransposeOperation.ConjugateTranspose) TriangularSolveInPlaceCC(storageTriangle, diag, n, a, x);
            else if (transA == TransposeOperation.Transpose) TriangularSolveInPlaceTC(storageTriangle, diag, n, a, x);
            else TriangularSolveInPlaceNC(storageTriangle, diag, n, a, x);
        }
        /// <summary>
        /// Solves a * x = b in place by column-oriented substitution: once x[j] is final, column j
        /// times x[j] is subtracted from the entries still unsolved. Upper storage is back
        /// substitution, lower storage forward substitution.
        /// </summary>
        private static void TriangularSolveInPlaceNN(MatrixTriangle storageTriangle,
          MatrixDiagonal diag, int n, Array2D<DoubleComplex> a, ArraySlice<DoubleComplex> x)
        {
            DoubleComplex x_head;
            if (storageTriangle == MatrixTriangle.Upper)
            {
                for (int j = n - 1; j >= 0; j--)
                {
                    x_head = x[j];
                    // A zero component contributes nothing to the remaining entries, so its column
                    // update is skipped; x[j] is left at zero.
                    if (!x_head.IsZero)
                    {
                        // The chained assignment stores the quotient in x[j] and keeps it in
                        // x_head for the column update below; with unit diagonal x_head stays the
                        // right-hand-side value.
                        if (diag == MatrixDiagonal.NonUnitDiagonal) x[j] = x_head /= a[j, j];
                        for (int i = j - 1; i >= 0; i--)
                            x[i] = x[i] - x_head * a[i, j];
                    }
                }
            }
            else
            {
                // Lower storage resolves x[0] first, so j ascends and updates go to rows below j.
                for (int j = 0; j < n; j++)
                {
                    x_head = x[j];
                    if (!x_head.IsZero)
                    {
                        if (diag == MatrixDiagonal.NonUnitDiagonal) x[j] = x_head /= a[j, j];
                        for (int i = j + 1; i < n; i++)
                            x[i] = x[i] - x_head * a[i, j];
                    }
                }
            }
        }

        /// <summary>
        /// Column-oriented substitution like TriangularSolveInPlaceNN, but the diagonal divisor is
        /// conjugated and the column update uses ConjugateMultiply, so it solves with the
        /// conjugated entries of a.
        /// </summary>
        private static void TriangularSolveInPlaceNC(MatrixTriangle storageTriangle,
            MatrixDiagonal diag, int n, Array2D<DoubleComplex> a,
            ArraySlice<DoubleComplex> x)
        {
            DoubleComplex x_head;
            if (storageTriangle == MatrixTriangle.Upper)
            {
                for (int j = n - 1; j >= 0; j--)
                {
                    x_head = x[j];
                    if (!x_head.IsZero)
                    {
                        // The quotient must be in x_head before the inner loop, because every
                        // following row update is scaled by it.
                        if (diag == MatrixDiagonal.NonUnitDiagonal) x_head = x[j] = x_head / a[j, j].Conjugate();
                        for (int i = j - 1; i >= 0; i--)
                            x[i] -= DoubleComplex.ConjugateMultiply(a[i, j], x_head);
                    }
                }
            }
            else
            {
                for (int j = 0; j < n; j++)
                {
                    x_head = x[j];
                    if (!x_head.IsZero)
                    {
                        if (diag == MatrixDiagonal.NonUnitDiagonal) x_head = x[j] = x_head / a[j, j].Conjugate();
                        for (int i = j + 1; i < n; i++)
                            x[i] -= DoubleComplex.ConjugateMultiply(a[i, j], x_head);
                    }
                }
            }
        }
        /// <summary>
        /// Solves with the transpose of a using dot products: x[j] = (b[j] - sum of a[i, j] * x[i]
        /// over already solved i) / a[j, j]. For upper storage the transpose is lower, so j
        /// ascends; for lower storage it is upper, so j descends.
        /// </summary>
        private static void TriangularSolveInPlaceTC(MatrixTriangle storageTriangle,
            MatrixDiagonal diag, int n, Array2D<DoubleComplex> a,
            ArraySlice<DoubleComplex> x)
        {
            DoubleComplex x_head;
            if (storageTriangle == MatrixTriangle.Upper)
            {
                for (int j = 0; j < n; j++)
                {
                    x_head = x[j];
                    // Only x[0..j-1] are read here, and they already hold solved values from
                    // earlier iterations.
                    for (int i = 0; i < j; i++)
                        x_head -= a[i, j] * x[i];
                    // Division comes after the whole subtraction; with unit diagonal it is skipped
                    // and a[j, j] is never read.
                    if (diag == MatrixDiagonal.NonUnitDiagonal) x_head /= a[j, j];
                    x[j] = x_head;
                }
            }
            else
            {
                for (int j = n - 1; j >= 0; j--)
                {
                    x_head = x[j];
                    // Rows below j are the already solved ones when lower storage is traversed
                    // from the end.
                    for (int i = n - 1; i > j; i--)
                        x_head -= a[i, j] * x[i];
                    if (diag == MatrixDiagonal.NonUnitDiagonal) x_head /= a[j, j];
                    x[j] = x_head;
                }
            }
        }

        /// <summary>
        /// Dot-product substitution like TriangularSolveInPlaceTC, but each product goes through
        /// ConjugateMultiply and the divisor is the conjugated diagonal, matching the
        /// conjugate-transpose option in the dispatcher.
        /// </summary>
        private static void TriangularSolveInPlaceCC(MatrixTriangle storageTriangle,
            MatrixDiagonal diag, int n, Array2D<DoubleComplex> a,
            ArraySlice<DoubleComplex> x)
        {
            DoubleComplex x_head;
            if (storageTriangle == MatrixTriangle.Upper)
            {
                for (int j = 0; j < n; j++)
                {
                    x_head = x[j];
                    for (int i = 0; i < j; i++)
                        x_head -= DoubleComplex.ConjugateMultiply(a[i, j], x[i]);
                    if (diag == MatrixDiagonal.NonUnitDiagonal) x_head /= a[j, j].Conjugate();
                    x[j] = x_head;
                }
            }
            else
            {
                for (int j = n - 1; j >= 0; j--)
                {
                    x_head = x[j];
                    for (int i = n - 1; i > j; i--)
                        x_head -= DoubleComplex.ConjugateMultiply(a[i, j], x[i]);
                    if (diag == MatrixDiagonal.NonUnitDiagonal) x_head /= a[j, j].Conjugate();
                    x[j] = x_head;
                }
            }
        }

        #endregion

        #region Rank operations

        /// <summary>
        /// Computes y = alpha * A * x + beta * y where A is Hermitian and only the chosen triangle
        /// of a is read; each stored off-diagonal entry serves both its own position and its
        /// mirror, and only the real part of each diagonal entry is used.
        /// </summary>
        public override void HermitianMultiplyAndAddInPlace(MatrixTriangle storageTriangle,
          int n, DoubleComplex alpha, Array2D<DoubleComplex> a, ArraySlice<DoubleComplex> x,
          DoubleComplex beta, ArraySlice<DoubleComplex> y)
        {
            // With alpha zero and beta one, y would come out unchanged, so even the scaling pass
            // is skipped.
            if (n == 0 || (alpha == 0 && beta == 1))
                return;

            // y is scaled by beta before any products are added, so later steps only accumulate
            // into it.
            this.MultiplyInPlace(n, beta, y);

            // With alpha zero, the scaling was the whole result.
            if (alpha == 0)
                return;

            DoubleComplex temp1;
            DoubleComplex temp2;

            if (storageTriangle == MatrixTriangle.Upper)
            {
                for (int j = 0; j < n; j++)
                {
                    // temp1 spreads x[j] down column j, while temp2 gathers the mirrored row-j
                    // contributions from the same column.
                    temp1 = alpha * x[j];
                    temp2 = 0;
                    for (int i = 0; i < j; i++)
                    {
                        y[i] = y[i] + temp1 * a[i, j];
                        // Entry a[i, j] stands in for the unstored a[j, i] through
                        // ConjugateMultiply, so one pass over the upper triangle covers both
                        // halves.
                        temp2 += DoubleComplex.ConjugateMultiply(a[i, j], x[i]);
                    }
                    // The diagonal is taken as real; any imaginary part stored in a[j, j] is
                    // ignored.
                    y[j] = y[j] + (temp1 * a[j, j].Re + alpha * temp2);
                }
            }
            else
            {
                for (int j = 0; j < n; j++)
                {
                    temp1 = alpha * x[j];
                    temp2 = 0;
                    // In lower storage the diagonal term is added first and the mirrored sum after
                    // the loop; the result is the same as the upper branch with the roles of rows
                    // and columns swapped.
                    y[j] = y[j] + temp1 * a[j, j].Re;
                    for (int i = j + 1; i < n; i++)
                    {
                        y[i] = y[i] + temp1 * a[i, j];
                        temp2 += DoubleComplex.ConjugateMultiply(a[i, j], x[i]);
                    }
                    // Example with n = 2, lower: a[1, 0] feeds y[1] through alpha * x[0] * a[1, 0]
                    // and feeds y[0] here through ConjugateMultiply(a[1, 0], x[1]) scaled by
                    // alpha.
                    y[j] = y[j] + alpha * temp2;
                }
            }
        }

        /// <summary>
        /// Rank-one update of the m by n matrix a from x and y: for each column j, alpha * y[j] is
        /// formed and passed with column j and x to ArrayKernels.V.
        /// </summary>
        public override void RankUpdate(int m, int n, DoubleComplex alpha,
            ArraySlice<DoubleComplex> x, ArraySlice<DoubleComplex> y, Array2D<DoubleComplex> a)
        {
            if (m == 0 || n == 0 || alpha == 0)
                return;

            DoubleComplex temp;
            Array1D<DoubleComplex> a_j;

            for (int j = 0; j < n; j++)
            {
                temp = y[j];
                // The complex product alpha * y[j] is written out: for alpha = (0, 1) and y[j] =
                // (2, 3) it gives (0*2 - 1*3, 1*2 + 0*3) = (-3, 2).
                temp = new DoubleComplex(alpha.Re * temp.Re - alpha.Im * temp.Im,
                    alpha.Im * temp.Re + alpha.Re * temp.Im);
                a_j = a.Column(j);
                ArrayKernels.V(m, a_j, temp, x);
            }
        }

        /// <summary>
        /// Same column loop as RankUpdate, but the factor is alpha times the conjugate of y[j].
        /// </summary>
        public override void ConjugateRankUpdate(int m, int n, DoubleComplex alpha,
            ArraySlice<DoubleComplex> x, ArraySlice<DoubleComplex> y, Array2D<DoubleComplex> a)
        {
            if (m == 0 || n == 0 || alpha == 0)
                return;
            DoubleComplex temp;
            for (int j = 0; j < n; j++)
            {
                temp = y[j];
                // For alpha = (0, 1) and y[j] = (2, 3) this gives (0*2 + 1*3, 1*2 - 0*3) = (3, 2),
                // which equals alpha * (2 - 3i).
                temp = new DoubleComplex(alpha.Re * temp.Re + alpha.Im * temp.Im,
                    alpha.Im * temp.Re - alpha.Re * temp.Im);
                ArrayKernels.V(m, a.Column(j), temp, x);
            }
        }

        /// <summary>
        /// Hermitian rank-one update with a real alpha: each stored entry a[i, j] gains x[i] times
        /// the ConjugateMultiply of x[j] and alpha, and only the chosen triangle of a is written.
        /// </summary>
        public override void HermitianRankUpdate(MatrixTriangle storageTriangle, int n,
            double alpha, ArraySlice<DoubleComplex> x, Array2D<DoubleComplex> a)
        {
            if (n == 0 || alpha == 0) return;

            DoubleComplex temp;
            if (storageTriangle == MatrixTriangle.Upper)
            {
                for (int j = 0; j < n; j++)
                {
                    temp = x[j];
                    // A zero x[j] leaves all of column j unchanged, so that column is skipped.
                    if (temp != 0)
                    {
                        // temp2 depends only on the column, so it is computed once and reused for
                        // every row i.
                        DoubleComplex temp2 = DoubleComplex.ConjugateMultiply(temp, alpha);
                        for (int i = 0; i < j; i++)
                            a[i, j] = a[i, j] + x[i] * temp2;
                        // The diagonal gets x[j] times temp2; its imaginary part is not reset
                        // here.
                        a[j, j] += temp * temp2;
                    }
                }
            }
            else
            {
                for (int j = 0; j < n; j++)
                {
                    temp = x[j];
                    if (temp != 0)
                    {
                        DoubleComplex temp2 = DoubleComplex.ConjugateMultiply(temp, alpha);
                        for (int i = j + 1; i < n; i++)
                            a[i, j] = a[i, j] + x[i] * temp2;
                        a[j, j] += temp * temp2;
                    }
                }
            }
        }
        /// <summary>
        /// Hermitian rank-two update: the chosen triangle of a gains the contribution of alpha with
        /// x and the conjugate of y plus the conjugate of alpha with y and the conjugate of x, and
        /// the diagonal is kept real. It follows the standard BLAS argument checks and stride-based
        /// indexing.
        /// </summary>
        public override void HermitianRankUpdate(MatrixTriangle storageTriangle, int n,
            DoubleComplex alpha, ArraySlice<DoubleComplex> x, ArraySlice<DoubleComplex> y,
            Array2D<DoubleComplex> a)
        {
            DoubleComplex temp1 = DoubleComplex.Zero;
            DoubleComplex temp2 = DoubleComplex.Zero;
            int j = 0;
            int ix = 0;
            int iy = 0;
            int i = 0;
            int jx = 0;
            int jy = 0;

            // aArr1D holds the array behind x and is paired with xInc; yArr1D is paired with yInc.
            // The strided branches step through these arrays rather than through the slices.
            Array1D<DoubleComplex> aArr1D = x.AsArray1D();
            int xInc = x.Stride;
            Array1D<DoubleComplex> yArr1D = y.AsArray1D();
            int yInc = y.Stride;
            Array1D<DoubleComplex> aOut;
            int lda = a.LeadingDimension;
            int info = 0;

            // The info values follow BLAS convention: each one is the position of the first
            // invalid argument in the ZHER2 argument list.
            if (!(storageTriangle == MatrixTriangle.Upper || storageTriangle == MatrixTriangle.Lower))
            {
                info = 1;
            }
            else if (n < 0)
            {
                info = 2;
            }
            else if (xInc == 0)
            {
                info = 5;
            }
            else if (yInc == 0)
            {
                info = 7;
            }
            else if (lda < Math.Max(1, n))
            {
                info = 9;
            }

            if (info != 0)
            {
                // On invalid arguments XERBLA is called with the routine name and info code, and
                // nothing in a is modified.
                this.XERBLA("ZHER2 ", info);
            }
            else
            {
                // These return only after validation, so bad strides or leading dimension are
                // still reported when n is zero.
                if (n == 0 || alpha == DoubleComplex.Zero)
                    return;

                if ((!(xInc == 1 && yInc == 1)))
                {
                    jx = 0;
                    jy = 0;
                }
                if (storageTriangle == MatrixTriangle.Upper)
                {
                    // Unit-stride branch: element j of each vector sits at array index j.
                    if (xInc == 1 && yInc == 1)
                    {
                        for (j = 0; j < n; j++)
                        {
                            aOut = a.Column(j);
                            // When both x[j] and y[j] are zero, column j gets nothing but the
                            // diagonal cleanup in the else branch.
                            if (!aArr1D[j].IsZero || !yArr1D[j].IsZero)
                            {
                                // temp1 scales x into column j and temp2 scales y, so one pass
                                // adds both rank-one terms.
                                temp1 = DoubleComplex.ConjugateMultiply(yArr1D[j], alpha);
                                temp2 = DoubleComplex.Conjugate(DoubleComplexOperations.Multiply(alpha, aArr1D[j]));
                                for (i = 0; i < j; i++)
                                {
                                    aOut[i] = DoubleComplexOperations.Add(
                                        DoubleComplexOperations.Add(
                                        aOut[i],
                                        DoubleComplexOperations.Multiply(aArr1D[i], temp1)),
                                    DoubleComplexOperations.Multiply(yArr1D[i], temp2));
                                }
                                // Only the real part of the diagonal increment is added and the
                                // old imaginary part is dropped; e.g. alpha = 2, x[j] = y[j] = 1
                                // gives temp1 = temp2 = 2, so the real part grows by 1*2 + 1*2 =
                                // 4.
                                a[j, j] = new DoubleComplex(a[j, j].Re +
                                       DoubleComplexOperations.Add(
                                           DoubleComplexOperations.Multiply(aArr1D[j], temp1),
                                           DoubleComplexOperations.Multiply(yArr1D[j], temp2)).Re);
                            }
                            else
                            {
                                // Even with nothing to add, the diagonal's imaginary part is
                                // cleared so the result keeps a real diagonal.
                                a[j, j] = new DoubleComplex(a[j, j].Re);
                            }
                        }
                    }
                    else
                    {
                        // Strided branch: jx and jy track the array positions of element j, and ix
                        // and iy restart at zero for each column.
                        for (j = 0; j < n; j++)
                        {
                            aOut = a.Column(j);
                            if (!x[j].IsZero || !y[j].IsZero)
                            {
                                temp1 = DoubleComplex.ConjugateMultiply(y[j], alpha);
                                temp2 =
                                    DoubleComplex.Conjugate(DoubleComplexOperations.Multiply(alpha, x[j]));
                                // Rows 0..j-1 of the upper triangle start from array position zero
                                // in each vector.
                                ix = 0;
                                iy = 0;
                                for (i = 0; i < j; i++)
                                {
                                    aOut[i] = DoubleComplexOperations.Add(
                                            DoubleComplexOperations.Add(
                                            aOut[i],
                                            DoubleComplexOperations.Multiply(aArr1D[ix], temp1)),
                                        DoubleComplexOperations.Multiply(yArr1D[iy], temp2));

                                    ix += xInc;
                                    iy += yInc;
                                }
                                a[j, j] = new DoubleComplex(a[j, j].Re +
                                    DoubleComplexOperations.Add(
                                        DoubleComplexOperations.Multiply(aArr1D[jx], temp1),
                                        DoubleComplexOperations.Multiply(yArr1D[jy], temp2)).Re);
                            }
                            else
                            {
                                a[j, j] = new DoubleComplex(a[j, j].Re);
                            }
                            // Advanced in both the zero and nonzero cases, so jx and jy stay
                            // aligned with j.
                            jx += xInc;
                            jy += yInc;
                        }
                    }
                }
                else
                {
                    // Lower storage updates the diagonal first and then rows j+1..n-1 of column j.
                    if (xInc == 1 && yInc == 1)
                    {
                        for (j = 0; j < n; j++)
                        {
                            aOut = a.Column(j);
                            if (!aArr1D[j].IsZero || !yArr1D[j].IsZero)
                            {
                                temp1 = DoubleComplex.ConjugateMultiply(yArr1D[j], alpha);
                                temp2 = DoubleComplex.Conjugate(DoubleComplexOperations.Multiply(alpha, aArr1D[j]));
                                // Same real-only diagonal rule as in the upper branch.
                                a[j, j] = new DoubleComplex(a[j, j].Re +
                                    DoubleComplexOperations.Add(
                                        DoubleComplexOperations.Multiply(aArr1D[j], temp1),
                                        DoubleComplexOperations.Multiply(yArr1D[j], temp2)).Re);
                                for (i = j + 1; i < n; i++)
                                {
                                    aOut[i] = DoubleComplexOperations.Add(
                                            DoubleComplexOperations.Add(
                                            aOut[i],
                                            DoubleComplexOperations.Multiply(aArr1D[i], temp1)),
                                        DoubleComplexOperations.Multiply(yArr1D[i], temp2));
                                }
                            }
                            else
                            {
                                a[j, j] = new DoubleComplex(a[j, j].Re);
                            }
                        }
                    }
                    else
                    {
                        // Lower strided branch: the test and the temporaries read x and y through
                        // jx and jy rather than through the slices.
                        for (j = 0; j < n; j++)
                        {
                            aOut = a.Column(j);
                            if (!aArr1D[jx].IsZero || !yArr1D[jy].IsZero)
                            {
                                temp1 = DoubleComplex.ConjugateMultiply(yArr1D[jy], alpha);
                                temp2 = DoubleComplex.Conjugate(DoubleComplexOperations.Multiply(alpha, aArr1D[jx]));
                                a[j, j] = new DoubleComplex(a[j, j].Re +
                                    DoubleComplexOperations.Add(
                                        DoubleComplexOperations.Multiply(aArr1D[jx], temp1),
                                        DoubleComplexOperations.Multiply(yArr1D[jy], temp2)).Re);
                                // ix and iy start at element j and are advanced before use, so the
                                // first row touched is j+1.
                                ix = jx;
                                iy = jy;
                                for (i = j + 1; i < n; i++)
                                {
                                    ix += xInc;
                                    iy += yInc;
                                    aOut[i] = DoubleComplexOperations.Add(
                                            DoubleComplexOperations.Add(
                                            aOut[i],
                                            DoubleComplexOperations.Multiply(aArr1D[ix], temp1)),
                                        DoubleComplexOperations.Multiply(yArr1D[iy], temp2));
                                }
                            }
                            else
                            {
                                a[j, j] = new DoubleComplex(a[j, j].Re);
                            }
                            // These positions are advanced even for skipped columns, keeping
                            // element j of each vector at jx and jy.
                            jx += xInc;
                            jy += yInc;
                        }
                    }
                }
            }
        }

        #endregion
    }
}
