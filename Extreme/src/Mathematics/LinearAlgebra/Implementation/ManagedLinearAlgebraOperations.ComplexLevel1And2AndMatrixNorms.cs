/*
 * Supplies the complex double-precision BLAS-style routines of ManagedLinearAlgebraOperations: a
 * symmetric rank-2k update; vector scaling, update, dot products, swap, copy, norms, index search
 * and plane rotation; general and triangular matrix-vector products; and real matrix norms handed
 * to LapackRoutines. Most vector routines follow one pattern. They return at once when n is not
 * positive. Then they pick either a unit-stride path over an Array1D view from AsArray1D or a
 * general path over the ArraySlice, and pass the work to ArrayKernels. The private AbsoluteSum
 * helper is the piece shared by the zero test, the one norm and the index search.
 */
using System;
using Extreme.Collections;

namespace Extreme.Mathematics.LinearAlgebra.Implementation
{
    /// <summary>
    /// Implements linear algebra operations in managed code.
    /// </summary>
    public partial class ManagedLinearAlgebraOperations :
        Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, DoubleComplex>,
        Extreme.Mathematics.Implementation.ILinearAlgebraOperations<double>,
        Extreme.Mathematics.Implementation.ILinearAlgebraOperations<DoubleComplex>,
        IImplementation, IParallelized
    {
        #region Level 3 BLAS routines

        #region SymmetricRankUpdate

        /// <summary>
        /// Forms beta*C plus alpha*(A*B^T + B*A^T) when trans is None, or beta*C plus alpha*(A^T*B
        /// + B^T*A) when trans is Transpose, using plain transposes with no conjugation. The loops
        /// address only the triangle of the n by n matrix C named by storageTriangle. With trans
        /// None, A and B are n by k; otherwise they are k by n.
        /// </summary>
        public override void SymmetricRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, DoubleComplex alpha, Array2D<DoubleComplex> a, Array2D<DoubleComplex> b, DoubleComplex beta, Array2D<DoubleComplex> c)
        {
            DoubleComplex temp1 = DoubleComplex.Zero;
            DoubleComplex temp2 = DoubleComplex.Zero;
            int i = 0;
            int info = 0;
            int j = 0;
            int l = 0;
            int nrowa = 0;
            bool upper = false;
            // Test the input parameters.
            int lda = a.LeadingDimension;
            int ldb = b.LeadingDimension;
            int ldc = c.LeadingDimension;
            // nrowa is the row count A and B must have: n without transposition and k with it. It
            // bounds the leading dimension checks below; for trans Transpose, n 3 and k 5, lda and
            // ldb must be at least 5.
            if (trans == TransposeOperation.None)
            {
                nrowa = n;
            }
            else
            {
                nrowa = k;
            }
            upper = storageTriangle == MatrixTriangle.Upper;
            info = 0;
            // Checks run in argument order and only the first failure is kept, so info holds a
            // single position code: 1 triangle, 2 trans, 3 n, 4 k, 7 lda, 9 ldb, 12 ldc. Only None
            // and Transpose pass check 2.
            if (!upper && storageTriangle != MatrixTriangle.Lower)
            {
                info = 1;
            }
            else if (trans != TransposeOperation.None && trans != TransposeOperation.Transpose)
            {
                info = 2;
            }
            else if (n < 0)
            {
                info = 3;
            }
            else if (k < 0)
            {
                info = 4;
            }
            else if (lda < Math.Max(1, nrowa))
            {
                info = 7;
            }
            else if (ldb < Math.Max(1, nrowa))
            {
                info = 9;
            }
            else if (ldc < Math.Max(1, n))
            {
                info = 12;
            }
            if (info != 0)
            {
                // On a bad argument the method returns after XERBLA is called, without touching C.
                this.XERBLA("ZSYR2K", info);
                return;
            }
            // Quick return if possible.
            if (n == 0 || (alpha == DoubleComplex.Zero || k == 0)
                && beta == DoubleComplex.One)
            {
                // Because && binds tighter than ||, this returns when n is zero, or when the
                // update term vanishes (alpha or k zero) and beta is one, leaving C exactly as
                // given.
                return;
            }

            // And when  alpha.eq.zero.
            if (alpha == DoubleComplex.Zero)
            {
                // With alpha zero only the beta step remains, applied to the stored part of each
                // column. The upper triangle uses rows 0..j; the lower uses rows j..n-1 through
                // From(j). For n 4 and j 1 that is 2 entries upper and 3 lower.
                if (upper)
                {
                    if (beta == DoubleComplex.Zero)
                    {
                        for (j = 0; j < n; j++)
                        {
                            var cColumn = c.Column(j);
                            ArrayKernels.O<DoubleComplex>(j + 1, DoubleComplex.Zero, cColumn);
                            i = j + 1;
                        }
                    }
                    else
                    {
                        for (j = 0; j < n; j++)
                        {
                            var cColumn = c.Column(j);
                            ArrayKernels.O(j + 1, beta, cColumn);
                            i = j + 1;
                        }
                    }
                }
                else
                {
                    if (beta == DoubleComplex.Zero)
                    {
                        for (j = 0; j < n; j++)
                        {
                            var cColumn = c.Column(j);
                            ArrayKernels.O<DoubleComplex>(n - j, DoubleComplex.Zero, cColumn.From(j));
                            i = n;
                        }
                    }
                    else
                    {
                        for (j = 0; j < n; j++)
                        {
                            var cColumn = c.Column(j);
                            ArrayKernels.O(n - j, beta, cColumn.From(j));
                            i = n;
                        }
                    }
                }
            }
            else
            {
                // start the operations.
                if (trans == TransposeOperation.None)
                {
                    // Column-sweep form: for each column j of C, each index l contributes
                    // alpha*B[j,l] times column l of A plus alpha*A[j,l] times column l of B, over
                    // rows 0..j. Summed over l this gives alpha*(A*B^T + B*A^T)[i,j].
                    if (upper)
                    {
                        for (j = 0; j < n; j++)
                        {
                            var cColumn = c.Column(j);
                            Extreme.Collections.ArraySlice<DoubleComplex> aRow = a.Row(j);
                            var bRow = b.Row(j);
                            // The stored part of column j is handled for beta before accumulation
                            // starts, so the sums below build on it. A beta of one needs no call
                            // at all.
                            if (beta == DoubleComplex.Zero)
                            {
                                ArrayKernels.O<DoubleComplex>(j + 1, DoubleComplex.Zero, cColumn);
                                i = j + 1;
                            }
                            else if (beta != DoubleComplex.One)
                            {
                                ArrayKernels.O(j + 1, beta, cColumn);
                                i = j + 1;
                            }
                            for (l = 0; l < k; l++)
                            {
                                var aColumn = a.Column(l);
                                var bColumn = b.Column(l);
                                // When A[j,l] and B[j,l] are both zero, index l contributes
                                // nothing to column j, so its inner loop is skipped.
                                if (aRow[l] != DoubleComplex.Zero || bRow[l] != DoubleComplex.Zero)
                                {
                                    temp1 = alpha * bRow[l];
                                    temp2 = alpha * aRow[l];
                                    for (i = 0; i <= j; i++)
                                    {
                                        cColumn[i] += aColumn[i] * temp1 + bColumn[i] * temp2;
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        // Same sweep for the lower triangle, covering rows j..n-1 of column j; the
                        // kernel is given n-j entries starting at From(j).
                        for (j = 0; j < n; j++)
                        {
                            var cColumn = c.Column(j);
                            Extreme.Collections.ArraySlice<DoubleComplex> aRow = a.Row(j);
                            var bRow = b.Row(j);
                            if (beta == DoubleComplex.Zero)
                            {
                                ArrayKernels.O<DoubleComplex>(n - j, DoubleComplex.Zero, cColumn.From(j));
                                i = n;
                            }
                            else if (beta != DoubleComplex.One)
                            {
                                ArrayKernels.O(n - j, beta, cColumn.From(j));
                                i = n;
                            }
                            for (l = 0; l < k; l++)
                            {
                                var aColumn = a.Column(l);
                                var bColumn = b.Column(l);
                                if (aRow[l] != DoubleComplex.Zero || bRow[l] != DoubleComplex.Zero)
                                {
                                    temp1 = alpha * bRow[l];
                                    temp2 = alpha * aRow[l];
                                    for (i = j; i < n; i++)
                                    {
                                        cColumn[i] += aColumn[i] * temp1 + bColumn[i] * temp2;
                                    }
                                }
                            }
                        }
                    }
                }
                else
                {
                    // Transposed form: each stored entry C[i,j] gets two inner products of length
                    // k. temp1 pairs column i of A with column j of B, and temp2 pairs column i of
                    // B with column j of A, giving (A^T*B + B^T*A)[i,j]. Here i runs from 0 to j.
                    if (upper)
                    {
                        for (j = 0; j < n; j++)
                        {
                            var bColumnJ = b.Column(j);
                            var aColumnJ = a.Column(j);
                            var cColumn = c.Column(j);
                            for (i = 0; i <= j; i++)
                            {
                                var aColumnI = a.Column(i);
                                var bColumnI = b.Column(i);
                                temp1 = DoubleComplex.Zero;
                                temp2 = DoubleComplex.Zero;
                                for (l = 0; l < k; l++)
                                {
                                    temp1 += aColumnI[l] * bColumnJ[l];
                                    temp2 += bColumnI[l] * aColumnJ[l];
                                }
                                // With beta zero the entry is assigned without reading its old
                                // value, so whatever C held there, NaN included, does not reach
                                // the result.
                                if (beta == DoubleComplex.Zero)
                                    cColumn[i] = alpha * temp1 + alpha * temp2;
                                else
                                    cColumn[i] = beta * cColumn[i] + alpha * temp1 + alpha * temp2;
                            }
                        }
                    }
                    else
                    {
                        // Lower-triangle version of the same inner products, with i running from j
                        // to n-1.
                        for (j = 0; j < n; j++)
                        {
                            var bColumnJ = b.Column(j);
                            var aColumnJ = a.Column(j);
                            var cColumn = c.Column(j);
                            for (i = j; i < n; i++)
                            {
                                var aColumnI = a.Column(i);
                                var bColumnI = b.Column(i);
                                temp1 = DoubleComplex.Zero;
                                temp2 = DoubleComplex.Zero;
                                for (l = 0; l < k; l++)
                                {
                                    temp1 += aColumnI[l] * bColumnJ[l];
                                    temp2 += bColumnI[l] * aColumnJ[l];
                                }
                                if (beta == DoubleComplex.Zero)
                                    cColumn[i] = alpha * temp1 + alpha * temp2;
                                else
                                    cColumn[i] = beta * cColumn[i] + alpha * temp1 + alpha * temp2;
                            }
                        }
                    }
                }
            }
        }
        #endregion

        #endregion

        #region Auxiliary BLAS routines

        #region Copy

        public override void Copy(MatrixTriangle storageTriangle, int m, int n, Array2D<double> a, Array2D<double> b)
        {
            // All arguments are forwarded unchanged; this method adds no checks of its own.
            LapackRoutines.V(storageTriangle, m, n, a, b);
        }
        #endregion

        #region FullMatrixNorm

        /// <summary>
        /// Only the infinity norm gets a workspace, sized to at least one row sum per row. The
        /// other norms pass a null work array to LapackRoutines.O.
        /// </summary>
        public override double FullMatrixNorm(MatrixNorm norm, int m, int n, Array2D<double> a)
        {
            Array1D<double> work = null;
            if (norm == MatrixNorm.InfinityNorm)
                work = new Array1D<double>(Math.Max(m, 1));

            return LapackRoutines.DLANGE(norm, m, n, a, work);
        }
        #endregion

        #region TriangularMatrixNorm

        public override double TriangularMatrixNorm(MatrixNorm norm, MatrixTriangle storageTriangle, MatrixDiagonal diag, int m, int n, Array2D<double> a)
        {
            Array1D<double> work = null;
            // As for full matrices, only the infinity norm gets a workspace, sized Math.Max(m, 1)
            // from the row count, so m of 0 still yields length 1. Every other norm passes null to
            // DLANTR.
            if (norm == MatrixNorm.InfinityNorm)
                work = new Array1D<double>(Math.Max(m, 1));

            return LapackRoutines.DLANTR(norm, storageTriangle,
                diag, m, n, a, work);
        }
        #endregion

        #region SymmetricMatrixNorm

        public override double SymmetricMatrixNorm(MatrixNorm norm, MatrixTriangle storageTriangle, int n, Array2D<double> a)
        {
            Array1D<double> work = null;
            // Three norms get a workspace of Math.Max(n, 1) entries: Frobenius, infinity and one
            // norm. Any other value of norm passes null to DLANSY.
            if (norm == MatrixNorm.FrobeniusNorm ||
                norm == MatrixNorm.InfinityNorm ||
                norm == MatrixNorm.OneNorm)
                work = new Array1D<double>(Math.Max(n, 1));

            return LapackRoutines.DLANSY(norm, storageTriangle, n, a, work);
        }

        /// <summary>
        /// For real entries a Hermitian matrix is the same as a symmetric one, so this explicit
        /// interface member forwards to SymmetricMatrixNorm with identical arguments.
        /// </summary>
        double Extreme.Mathematics.Implementation.ILinearAlgebraOperations<double>.HermitianMatrixNorm(
            MatrixNorm norm, MatrixTriangle storageTriangle, int n,
            Array2D<double> a)
        {
            return this.SymmetricMatrixNorm(norm, storageTriangle, n, a);
        }

        #endregion

        #region AbsoluteSum

        /// <summary>
        /// Returns |Re| + |Im|, not the modulus; for 3-4i it gives 7 where the modulus is 5. It
        /// needs no square root and serves as the size measure in the alpha test of
        /// MultiplyAndAddInPlace, in RealOneNorm and in AbsoluteMaxIndex.
        /// </summary>
        private static double AbsoluteSum(DoubleComplex a)
        {
            return Math.Abs(a.Re) + Math.Abs(a.Im);
        }
        #endregion

        /// <summary>
        /// Multiplies the vector <paramref name="x"/> with the scalar <paramref name="a"/>.
        /// </summary>
        /// <param name="n">The order of the vector.</param>
        /// <param name="a">The scalar.</param>
        /// <param name="x">The vector.</param>
        public override void MultiplyInPlace(int n, DoubleComplex a, Extreme.Collections.ArraySlice<DoubleComplex> x)
        {
            // A non-positive n leaves x untouched.
            if (n <= 0)
            {
                return;
            }

            // At unit stride the kernel gets a contiguous Array1D view of x; any other stride
            // passes the slice itself.
            if (x.Stride == 1)
            {
                var xValues = x.AsArray1D();
                ArrayKernels.O(n, a, xValues);
                return;
            }

            ArrayKernels.O(n, a, x);
        }
        public override void MultiplyInPlace(int n, double da, Extreme.Collections.ArraySlice<DoubleComplex> x)
        {
            if (n <= 0)
            {
                return;
            }

            if (x.Stride == 1)
            {
                // The unit-stride view here is built from x.Values and x.Offset rather than
                // through AsArray1D.
                var xValues = new Array1D<DoubleComplex>(x.Values, x.Offset);
                ArrayKernels.O(n, da, xValues);
                return;
            }

            ArrayKernels.O(n, da, x);
        }

        public override void MultiplyAndAddInPlace(int n, DoubleComplex a, Extreme.Collections.ArraySlice<DoubleComplex> x, Extreme.Collections.ArraySlice<DoubleComplex> y)
        {
            if (n <= 0)
            {
                return;
            }

            // AbsoluteSum is zero only when both parts of alpha are zero; such an alpha adds
            // nothing, so y is returned unchanged.
            if (AbsoluteSum(a) == 0)
            {
                return;
            }

            int incx = x.Stride;
            int incy = y.Stride;
            // The fast path needs both slices at unit stride; a mix such as incx 1 and incy 2 goes
            // to the strided kernel.
            if (incx == 1 && incy == 1)
            {
                var xValues = x.AsArray1D();
                var yValues = y.AsArray1D();
                ArrayKernels.O(n, yValues, a, xValues);
                return;
            }

            ArrayKernels.V(n, y, a, x);
        }

        public override DoubleComplex ConjugateDotProduct(int n, Extreme.Collections.ArraySlice<DoubleComplex> x, Extreme.Collections.ArraySlice<DoubleComplex> y)
        {
            // An empty or negative length gives DoubleComplex.Zero, the value of an empty sum.
            if (n <= 0)
            {
                return DoubleComplex.Zero;
            }

            int incx = x.Stride;
            int incy = y.Stride;
            if (incx == 1 && incy == 1)
            {
                var xValues = x.AsArray1D();
                var yValues = y.AsArray1D();
                return ArrayKernels.Z(n, xValues, yValues);
            }

            return ArrayKernels.AB(n, x, y);
        }

        public override DoubleComplex DotProduct(int n, Extreme.Collections.ArraySlice<DoubleComplex> x, Extreme.Collections.ArraySlice<DoubleComplex> y)
        {
            // As in ConjugateDotProduct, n of zero or less yields zero without touching either
            // slice.
            if (n <= 0)
            {
                return DoubleComplex.Zero;
            }

            int incx = x.Stride;
            int incy = y.Stride;
            if (incx == 1 && incy == 1)
            {
                var xValues = x.AsArray1D();
                var yValues = y.AsArray1D();
                return ArrayKernels.O(n, xValues, yValues);
            }

            return ArrayKernels.V(n, x, y);
        }

        public override void Swap(int n, Extreme.Collections.ArraySlice<DoubleComplex> x, Extreme.Collections.ArraySlice<DoubleComplex> y)
        {
            // Nothing is exchanged when n is not positive.
            if (n <= 0)
            {
                return;
            }

            int incx = x.Stride;
            int incy = y.Stride;
            if (incx == 1 && incy == 1)
            {
                var xValues = x.AsArray1D();
                var yValues = y.AsArray1D();
                ArrayKernels.Z<DoubleComplex>(n, xValues, yValues);
                return;
            }

            ArrayKernels.AB<DoubleComplex>(n, x, y);
        }

        public override void Copy(int n, Extreme.Collections.ArraySlice<DoubleComplex> x, Extreme.Collections.ArraySlice<DoubleComplex> y)
        {
            if (n <= 0)
            {
                return;
            }

            int incx = x.Stride;
            int incy = y.Stride;
            if (incx == 1 && incy == 1)
            {
                var xValues = x.AsArray1D();
                var yValues = y.AsArray1D();
                ArrayKernels.O<DoubleComplex>(n, xValues, yValues);
                return;
            }

            ArrayKernels.V<DoubleComplex>(n, x, y);
        }
        /// <summary>
        /// Computes the Euclidean norm with a scaled sum of squares, treating each real and
        /// imaginary part as a separate entry. scale is the largest absolute part seen so far, and
        /// ssq satisfies scale^2*ssq = sum of squares so far. Only ratios of at most one are
        /// squared, so large or tiny parts do not overflow or underflow. Example x = [3+4i]: part 3
        /// sets ssq 1, scale 3; part 4 gives ssq 1 + (3/4)^2 = 1.5625, scale 4; norm 4*1.25 = 5.
        /// </summary>
        public override double TwoNorm(int n, Extreme.Collections.ArraySlice<DoubleComplex> x)
        {
            double norm = 0;
            double scale = 0;
            double ssq = 0;
            double temp = 0;
            int i = 0;
            Array1D<DoubleComplex> values = x.AsArray1D();
            int inc = x.Stride;

            if (n < 1)
            {
                norm = 0;
            }
            else
            {
                scale = 0;
                // Starting at scale 0 and ssq 1 sends the first nonzero part t into the first
                // branch: ssq = 1 + 1*(0/t)^2 = 1 and scale = t.
                ssq = 1;
                i = 0;
                // i is a raw index into values, stepping by the stride from 0 to (n-1)*inc; with a
                // positive stride of 2 and n 3 it visits 0, 2 and 4.
                while (inc > 0 ? i <= (n - 1) * inc : i >= (n - 1) * inc)
                {
                    // Zero parts are skipped; an all-zero vector keeps scale 0 and gives a norm of
                    // 0*sqrt(1) = 0.
                    if (values[i].Re != 0)
                    {
                        temp = Math.Abs(values[i].Re);
                        if (scale < temp)
                        {
                            ssq = 1 + ssq * Elementary.Pow(scale / temp, 2);
                            scale = temp;
                        }

                        else
                        {
                            // Reached only when scale is at least temp, and scale is positive once
                            // any nonzero part has been seen, so the division is defined and the
                            // ratio is at most one.
                            ssq += Elementary.Pow(temp / scale, 2);
                        }
                    }

                    if (values[i].Im != 0)
                    {
                        temp = Math.Abs(values[i].Im);
                        if (scale < temp)
                        {
                            ssq = 1 + ssq * Elementary.Pow(scale / temp, 2);
                            scale = temp;
                        }

                        else
                        {
                            ssq += Elementary.Pow(temp / scale, 2);
                        }
                    }


                    i += inc;
                }

                norm = scale * Math.Sqrt(ssq);
            }

            return norm;
        }
        /// <summary>
        /// Sums AbsoluteSum over the entries, so the result is the sum of |Re| + |Im|, not of the
        /// moduli; for [3+4i, -1] it is 7 + 1 = 8. A non-positive n gives 0.
        /// </summary>
        public override double RealOneNorm(int n, Extreme.Collections.ArraySlice<DoubleComplex> x)
        {
            double result = 0;

            if (n <= 0)
            {
                return result;
            }

            int incx = x.Stride;
            if (incx == 1)
            {
                Array1D<DoubleComplex> values = x.AsArray1D();
                for (int i = 0; i < n; i++)
                {
                    result += AbsoluteSum(values[i]);
                }

                return result;
            }

            for (int i = 0; i < n; i++)
            {
                result += AbsoluteSum(x[i]);
            }

            return result;
        }

        /// <summary>
        /// Returns the zero-based index of the first entry with the largest AbsoluteSum; the strict
        /// &gt; keeps the earlier index on ties. For [1, 3i, -2-2i] the sums are 1, 3, 4, giving 2;
        /// for [2, 2i] both are 2, giving 0. n below 1 also returns 0.
        /// </summary>
        public override int AbsoluteMaxIndex(int n, Extreme.Collections.ArraySlice<DoubleComplex> x)
        {
            int result = 0;
            if (n < 1)
            {
                return 0;
            }

            result = 0;
            // A single entry is its own maximum, so no scan is needed.
            if (n == 1)
            {
                return result;
            }

            if (x.Stride == 1)
            {
                var values = x.AsArray1D();
                double max = AbsoluteSum(values[0]);
                for (int i = 1; i < n; i++)
                {
                    double w = AbsoluteSum(values[i]);
                    if (w > max)
                    {
                        result = i;
                        max = w;
                    }
                }
            }
            else
            {
                double max = AbsoluteSum(x[0]);
                for (int i = 1; i < n; i++)
                {
                    double v = AbsoluteSum(x[i]);
                    if (v > max)
                    {
                        result = i;
                        max = v;
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// Applies a real plane rotation to each pair: x becomes c*x + s*y and y becomes c*y - s*x.
        /// The new x waits in temp until y has been computed from the old x; writing x first would
        /// feed the rotated value into the formula for y.
        /// </summary>
        public override void Rotate(int n, Extreme.Collections.ArraySlice<DoubleComplex> cx, Extreme.Collections.ArraySlice<DoubleComplex> cy, double c, double s)
        {
            int ix = 0;
            int iy = 0;
            int i = 0;
            DoubleComplex temp = DoubleComplex.Zero;
            Array1D<DoubleComplex> xValues = cx.AsArray1D();
            int incx = cx.Stride;
            Array1D<DoubleComplex> yValues = cy.AsArray1D();
            int incy = cy.Stride;
            if (n <= 0)
            {
                return;
            }

            if (incx == 1 && incy == 1)
            {
                for (i = 0; i < n; i++)
                {
                    temp = (DoubleComplex)c * xValues[i] + (DoubleComplex)s * yValues[i];
                    yValues[i] = (DoubleComplex)c * yValues[i] - (DoubleComplex)s * xValues[i];
                    xValues[i] = temp;
                }
            }

            else
            {
                ix = 0;
                iy = 0;
                // With a negative stride the walk starts at (n-1)*|inc| and moves toward 0, so for
                // n 3 and incx -2, ix takes 4, 2, 0.
                if (incx < 0)
                {
                    ix = (-n + 1) * incx;
                }

                if (incy < 0)
                {
                    iy = (-n + 1) * incy;
                }

                for (i = 0; i < n; i++)
                {
                    temp = (DoubleComplex)c * xValues[ix] + (DoubleComplex)s * yValues[iy];
                    yValues[iy] = (DoubleComplex)c * yValues[iy] - (DoubleComplex)s * xValues[ix];
                    xValues[ix] = temp;
                    ix += incx;
                    iy += incy;
                }
            }
        }

        #endregion

        #region Level 2 BLAS routines

        #region  MatrixMultiplyAndAdd

        /// <summary>
        /// Computes y = beta*y + alpha*op(A)*x for an m by n matrix A, with op chosen by transA.
        /// The quick return comes first, so m or n zero, or alpha zero with beta one, returns
        /// before any argument is checked.
        /// </summary>
        public override void MultiplyAndAddInPlace(TransposeOperation transA,
            int m, int n, DoubleComplex alpha, Extreme.Collections.Array2D<DoubleComplex> a,
            Extreme.Collections.ArraySlice<DoubleComplex> x, DoubleComplex beta,
            Extreme.Collections.ArraySlice<DoubleComplex> y)
        {
            // Quick return if possible.
            if (m == 0 || n == 0 || alpha == 0 && beta == 1)
            {
                return;
            }

            // Check the arguments.
            if (m < 0)
                throw new ArgumentOutOfRangeException(nameof(m));
            if (n < 0)
                throw new ArgumentOutOfRangeException(nameof(n));
            if (object.ReferenceEquals(a, null))
                throw new ArgumentNullException(nameof(a));
            if (object.ReferenceEquals(x, null))
                throw new ArgumentNullException(nameof(x));
            if (object.ReferenceEquals(y, null))
                throw new ArgumentNullException(nameof(y));

            // Start the operations. In this version the 
            // elements of A are accessed sequentially with 
            // one pass through A.

            // First form  y := beta*y.
            if (beta != DoubleComplex.One)
            {
                // y is treated as length m when transA has no Transpose bit and n when it has one.
                // Beta zero passes DoubleComplex.Zero to the kernel instead of beta.
                int n1 = ((transA & TransposeOperation.Transpose) == 0 ? m : n);
                if (beta == DoubleComplex.Zero)
                    ArrayKernels.O<DoubleComplex>(n1, DoubleComplex.Zero, y);
                else
                    ArrayKernels.O(n1, beta, y);
            }

            // With alpha zero only the beta step applies, so the loops are skipped.
            if (alpha.IsZero)
                return;
            switch (transA)
            {
                case TransposeOperation.None:
                    // Column sweep over A: each nonzero x[j] goes to the kernel as alpha*x[j]
                    // together with y and column j; zero entries of x are skipped.
                    for (int j = 0; j < n; j++)
                    {
                        var xj = x[j];
                        if (!xj.IsZero)
                            ArrayKernels.O(m, y, alpha * xj, a.Column(j));
                    }

                    break;

                case TransposeOperation.ConjugateTranspose:
                    // Each of the first n entries of y gets alpha times the kernel result over m
                    // entries of column i and x, added to its already beta-handled value.
                    for (int i = 0; i < n; i++)
                    {
                        y[i] = y[i] + alpha * ArrayKernels.AB(m, a.Column(i), x);
                    }

                    break;

                case TransposeOperation.Conjugate:
                    // Column sweep like the None case, written out here. alpha*x[j] is computed
                    // once per column, and each of the m entries of y gets ConjugateMultiply of
                    // the column entry and that product.
                    for (int j = 0; j < n; j++)
                    {
                        var xj = x[j];
                        if (!xj.IsZero)
                        {
                            var colA = a.Column(j);
                            var tempx = alpha * xj;
                            for (int i = 0; i < m; i++)
                            {
                                y[i] += DoubleComplex.ConjugateMultiply(colA[i], tempx);
                            }
                        }
                    }

                    break;

                case TransposeOperation.Transpose:
                    // Same form as the ConjugateTranspose case, with ArrayKernels.V in place of
                    // ArrayKernels.AB.
                    for (int i = 0; i < n; i++)
                    {
                        y[i] = y[i] + alpha * ArrayKernels.V(m, a.Column(i), x);
                    }

                    break;
                default:
                    // An unknown transA throws only after y has already gone through the beta
                    // step.
                    throw new ArgumentOutOfRangeException(nameof(transA));
            }
        }
        #endregion

        #region TriangularMatrixMultiply

        /// <summary>
        /// Overwrites x with op(A)*x for the n by n triangular A, choosing a helper by transA. Any
        /// value other than None, ConjugateTranspose and Transpose goes to
        /// TriangularMultiplyConjugate.
        /// </summary>
        public override void TriangularMultiplyInPlace(MatrixTriangle storageTriangle,
            TransposeOperation transA,
            MatrixDiagonal diag, int n, Extreme.Collections.Array2D<DoubleComplex> a,
            Extreme.Collections.ArraySlice<DoubleComplex> x)
        {

            // Quick return if possible.
            if (n == 0)
            {
                return;
            }

            if (transA == TransposeOperation.None)
            {
                TriangularMultiplyNoTranspose(storageTriangle, diag, n, a, x);
            }

            else if (transA == TransposeOperation.ConjugateTranspose)
            {
                TriangularMultiplyInPlaceNC(storageTriangle, diag, n, a, x);
            }

            else if (transA == TransposeOperation.Transpose)
            {
                TriangularMultiplyInPlaceNN(storageTriangle, diag, n, a, x);
            }

            else
            {
                TriangularMultiplyConjugate(storageTriangle, diag, n, a, x);
            }
        }

        /// <summary>
        /// Forms x = A*x in place. For the upper triangle, columns run forward; earlier columns
        /// write only rows above themselves, so x[i] still holds its input value when reached. Each
        /// column adds x[i]*A[j,i] to x[j] above the diagonal, then scales x[i] by A[i,i] unless
        /// the diagonal is unit, whose entries are not read. Example n 2: i 0 gives x0*a00; i 1
        /// adds x1*a01 to x0 and sets x1 to x1*a11.
        /// </summary>
        private static void TriangularMultiplyNoTranspose(
            MatrixTriangle storageTriangle, MatrixDiagonal diag, int n,
            Array2D<DoubleComplex> a,
            Extreme.Collections.ArraySlice<DoubleComplex> x)
        {
            int i;
            if (storageTriangle == MatrixTriangle.Upper)
            {
                for (i = 0; i < n; i++)
                {
                    {
                        DoubleComplex xi = x[i];
                        // A zero x[i] is skipped, since its column would add only zeros.
                        if (!xi.IsZero)
                        {
                            for (int j = 0; j < i; ++j)
                            {
                                x[j] += (xi * a[j, i]);
                            }

                            if (diag == MatrixDiagonal.NonUnitDiagonal)
                                x[i] *= a[i, i];
                        }
                    }
                }
            }
            else
            {
                // The lower triangle mirrors this backward: columns run from n-1 down, each adding
                // only to rows below itself, so x[i] is unchanged until its own column.
                for (i = n - 1; i >= 0; --i)
                {
                    {
                        DoubleComplex xi = x[i];
                        if (!xi.IsZero)
                        {
                            for (int j = n - 1; j >= i + 1; --j)
                            {
                                x[j] += (xi * a[j, i]);
                            }

                            if (diag == MatrixDiagonal.NonUnitDiagonal)
                                x[i] *= a[i, i];
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same two sweeps and ordering as TriangularMultiplyNoTranspose. Off-diagonal terms use
        /// ConjugateMultiply of A[j,i] and x[i], and a non-unit diagonal uses the conjugate of
        /// A[i,i].
        /// </summary>
        private static void TriangularMultiplyConjugate(
            MatrixTriangle storageTriangle, MatrixDiagonal diag, int n,
            Array2D<DoubleComplex> a,
            Extreme.Collections.ArraySlice<DoubleComplex> x)
        {
            int i;
            if (storageTriangle == MatrixTriangle.Upper)
            {
                for (i = 0; i < n; i++)
                {
                    {
                        DoubleComplex xi = x[i];
                        if (!xi.IsZero)
                        {
                            for (int j = 0; j < i; ++j)
                            {
                                x[j] += (DoubleComplex.ConjugateMultiply(a[j, i], xi));
                            }

                            if (diag == MatrixDiagonal.NonUnitDiagonal)
                                x[i] = x[i] * (a[i, i].Conjugate());
                        }
                    }
                }
            }
            else
            {
                for (i = n - 1; i >= 0; --i)
                {
                    {
                        DoubleComplex xi = x[i];
                        if (!xi.IsZero)
                        {
                            for (int j = n - 1; j >= i + 1; --j)
                            {
                                x[j] += (DoubleComplex.ConjugateMultiply(a[j, i], xi));
                            }

                            if (diag == MatrixDiagonal.NonUnitDiagonal)
                                x[i] = x[i] * (a[i, i].Conjugate());
                        }
                    }
                }
            }
        }
        #endregion

        #endregion
    }
}
