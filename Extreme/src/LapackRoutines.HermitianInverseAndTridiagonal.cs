using Extreme.Collections;
using Extreme.Mathematics.Implementation;
using Extreme.Mathematics.LinearAlgebra.Implementation;
using System;
using static Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack;

namespace Extreme
{
    /// <summary>
    /// Implements the ZHETRI, ZHECON, ZHETD2 and ZHETRD routines.
    /// </summary>
    internal partial class LapackRoutines
    {
        /// <summary>
        /// Inverts a Hermitian matrix already factored with Bunch-Kaufman pivoting, overwriting the
        /// stored triangle with the same triangle of the inverse. pivots uses the factorization's
        /// convention: a positive entry marks a 1x1 block, a non-positive entry marks one row of a
        /// 2x2 block. work needs at least n entries. On return info is 0, a negative argument
        /// index, or the 1-based index of a zero 1x1 pivot, in which case the matrix is left
        /// unchanged.
        /// </summary>
        public static void Zhetri(Extreme.Mathematics.MatrixTriangle triangle, int n, Extreme.Collections.Array2D<Extreme.Mathematics.DoubleComplex> matrix, Extreme.Collections.Array1D<int> pivots, Extreme.Collections.Array1D<Extreme.Mathematics.DoubleComplex> work, out int info)
        {
            info = 0;
            Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, Extreme.Mathematics.DoubleComplex> lapack = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool upper = false;
            int j = 0;
            int k = 0;
            int kp = 0;
            int kstep = 0;
            double ak = 0;
            double akp1 = 0;
            double d = 0;
            double t = 0;
            Extreme.Mathematics.DoubleComplex akkp1 = Extreme.Mathematics.DoubleComplex.Zero;
            Extreme.Mathematics.DoubleComplex temp = Extreme.Mathematics.DoubleComplex.Zero;
            int leadingDimension = matrix.LeadingDimension;
            info = 0;
            upper = triangle == Extreme.Mathematics.MatrixTriangle.Upper;
            bool condition = upper || triangle == Extreme.Mathematics.MatrixTriangle.Lower;
            if (!(condition))
                info = -1;
            else
            {
                condition = n >= 0;
                if (!(condition))
                    info = -2;
                else
                {
                    // Only the leading dimension is checked; the array is assumed to hold at least
                    // n columns and the pivots and work arrays at least n entries.
                    condition = leadingDimension >= System.Math.Max(1, n);
                    if (!(condition))
                        info = -4;
                }
            }
            condition = info == 0;
            if (!(condition))
            {
                // Argument errors are reported through XERBLA with the positive argument number, and
                // nothing is computed.
                lapack.XERBLA("ZHETRI", -info);
            }
            else
            {
                condition = !(n == 0);
                if (!(condition))
                    return;
                // Singularity is checked before anything is overwritten, so a singular matrix
                // comes back unchanged with info set to the offending 1-based index. Upper storage
                // scans from the last pivot down and lower storage scans from the first up, so the
                // index reported is the first zero 1x1 pivot met in that order.
                condition = !(upper);
                if (!(condition))
                {
                    info = n;
                    while (info >= 1)
                    {
                        condition = pivots[info - 1] <= 0 || !(matrix[info - 1, info - 1] == Extreme.Mathematics.DoubleComplex.Zero);
                        if (!condition)
                            return;
                        info = info - 1;
                    }
                }
                else
                {
                    info = 1;
                    while (info <= n)
                    {
                        condition = pivots[info - 1] <= 0 || !(matrix[info - 1, info - 1] == Extreme.Mathematics.DoubleComplex.Zero);
                        if (!condition)
                            return;
                        info = info + 1;
                    }
                }
                // info was used as the scan index, so it must be reset here; otherwise a
                // nonsingular matrix would report n or n + 1.
                info = 0;
                condition = !(upper);
                if (!(condition))
                {
                    // Upper storage works forward: once the leading k-by-k block holds its
                    // inverse, column k is updated from it. For example, k = 0 needs no update
                    // because the leading block is empty.
                    k = 0;
                    while (k + 1 <= n)
                    {
                        condition = pivots[k] <= 0;
                        if (!(condition))
                        {
                            // A 1x1 diagonal entry of a Hermitian factor is real, so only its real
                            // part is inverted and the imaginary part is cleared.
                            matrix[k, k] = new Extreme.Mathematics.DoubleComplex(1 / matrix[k, k].Re);
                            condition = k + 1 <= 1;
                            if (!(condition))
                            {
                                // The column must be copied to work first, because the multiply
                                // writes its result over the same column it reads.
                                lapack.Copy(k, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.Column(k))), ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(work)));
                                lapack.HermitianMultiplyAndAddInPlace(triangle, k, -Extreme.Mathematics.DoubleComplex.One, matrix, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(work)), Extreme.Mathematics.DoubleComplex.Zero, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.Column(k))));
                                matrix[k, k] -= lapack.ConjugateDotProduct(k, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(work)), ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.Column(k)))).Re;
                            }
                            kstep = 1;
                        }
                        else
                        {
                            // For a 2x2 block [[a, b], [conj(b), c]], every entry is scaled by t =
                            // |b| before the determinant is formed, to keep intermediates in
                            // range. d = t * (a/t * c/t - 1) = (a*c - |b|^2) / t. The inverse
                            // entries then follow as c/(t*d), a/(t*d) and -b/(t*d). For example, a
                            // = 2, c = 3, b = 1 gives t = 1 and d = 5, so the inverse has 0.6, 0.4
                            // and -0.2.
                            t = Extreme.Mathematics.DoubleComplex.Abs(matrix[k, k + 1]);
                            ak = matrix[k, k].Re / t;
                            akp1 = matrix[k + 1, k + 1].Re / t;
                            akkp1 = Extreme.Mathematics.Generic.DoubleComplexOperations.Divide(matrix[k, k + 1], t);
                            d = t * (ak * akp1 - 1);
                            matrix[k, k] = new Extreme.Mathematics.DoubleComplex(akp1 / d);
                            matrix[k + 1, k + 1] = new Extreme.Mathematics.DoubleComplex(ak / d);
                            matrix[k, k + 1] = -Extreme.Mathematics.Generic.DoubleComplexOperations.Divide(akkp1, d);
                            condition = k + 1 <= 1;
                            if (!(condition))
                            {
                                lapack.Copy(k, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.Column(k))), ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(work)));
                                lapack.HermitianMultiplyAndAddInPlace(triangle, k, -Extreme.Mathematics.DoubleComplex.One, matrix, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(work)), Extreme.Mathematics.DoubleComplex.Zero, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.Column(k))));
                                matrix[k, k] = matrix[k, k] - lapack.ConjugateDotProduct(k, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(work)), ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.Column(k)))).Re;
                                // The off-diagonal entry of the block also takes the coupling
                                // between the two updated columns. It is computed before column k
                                // + 1 is overwritten, because it needs column k + 1 as it was.
                                matrix[k, k + 1] = matrix[k, k + 1] - lapack.ConjugateDotProduct(k, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.Column(k))), ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.Column(k + 1))));
                                lapack.Copy(k, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.Column(k + 1))), ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(work)));
                                lapack.HermitianMultiplyAndAddInPlace(triangle, k, -Extreme.Mathematics.DoubleComplex.One, matrix, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(work)), Extreme.Mathematics.DoubleComplex.Zero, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.Column(k + 1))));
                                matrix[k + 1, k + 1] = matrix[k + 1, k + 1] - lapack.ConjugateDotProduct(k, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(work)), ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.Column(k + 1)))).Re;
                            }
                            kstep = 2;
                        }
                        // Pivot entries are 1-based and may be negative for 2x2 blocks, so the row
                        // index is |pivots[k]| - 1. For a 2x2 block in upper storage this is read
                        // at k, the first column of the block.
                        kp = System.Math.Abs(pivots[k]) - 1;
                        condition = kp == k;
                        if (!(condition))
                        {
                            // Applies the symmetric interchange to the inverse. Rows above kp are
                            // swapped directly. The entries strictly between kp and k cross the
                            // diagonal, so they are conjugated as they move, and the entry at (kp,
                            // k) is conjugated in place.
                            lapack.Swap(kp, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.Column(k))), ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.Column(kp))));
                            j = kp + 1;
                            while (j < k)
                            {
                                temp = Extreme.Mathematics.DoubleComplex.Conjugate(matrix[j, k]);
                                matrix[j, k] = Extreme.Mathematics.DoubleComplex.Conjugate(matrix[kp, j]);
                                matrix[kp, j] = temp;
                                j++;
                            }
                            matrix[kp, k] = Extreme.Mathematics.DoubleComplex.Conjugate(matrix[kp, k]);
                            temp = matrix[k, k];
                            matrix[k, k] = matrix[kp, kp];
                            matrix[kp, kp] = temp;
                            // For a 2x2 block, the off-diagonal element that pairs with k also has
                            // to follow the interchange.
                            condition = !(kstep == 2);
                            if (!(condition))
                            {
                                temp = matrix[k, k + 1];
                                matrix[k, k + 1] = matrix[kp, k + 1];
                                matrix[kp, k + 1] = temp;
                            }
                        }
                        k += kstep;
                    }
                }
                else
                {
                    // Lower storage runs backward from the last column, updating from the trailing
                    // block that has already been inverted.
                    k = n - 1;
                    while (k + 1 >= 1)
                    {
                        condition = pivots[k] <= 0;
                        if (!(condition))
                        {
                            matrix[k, k] = new Extreme.Mathematics.DoubleComplex(1 / matrix[k, k].Re);
                            condition = k + 1 >= n;
                            if (!(condition))
                            {
                                lapack.Copy(n - k - 1, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.ColumnFrom(k + 1, k))), ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(work)));
                                lapack.HermitianMultiplyAndAddInPlace(triangle, n - k - 1, -Extreme.Mathematics.DoubleComplex.One, matrix.From(k + 1, k + 1), ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(work)), Extreme.Mathematics.DoubleComplex.Zero, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.ColumnFrom(k + 1, k))));
                                matrix[k, k] = matrix[k, k] - lapack.ConjugateDotProduct(n - k - 1, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(work)), ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.ColumnFrom(k + 1, k)))).Re;
                            }
                            kstep = 1;
                        }
                        else
                        {
                            // Same scaled 2x2 inverse as in the upper case, but the block occupies
                            // rows and columns k - 1 and k, so pivots[k] is the entry that marks
                            // it.
                            t = Extreme.Mathematics.DoubleComplex.Abs(matrix[k, k - 1]);
                            ak = matrix[k - 1, k - 1].Re / t;
                            akp1 = matrix[k, k].Re / t;
                            akkp1 = Extreme.Mathematics.Generic.DoubleComplexOperations.Divide(matrix[k, k - 1], t);
                            d = t * (ak * akp1 - 1);
                            matrix[k - 1, k - 1] = new Extreme.Mathematics.DoubleComplex(akp1 / d);
                            matrix[k, k] = new Extreme.Mathematics.DoubleComplex(ak / d);
                            matrix[k, k - 1] = -Extreme.Mathematics.Generic.DoubleComplexOperations.Divide(akkp1, d);
                            condition = k + 1 >= n;
                            if (!(condition))
                            {
                                lapack.Copy(n - k - 1, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.ColumnFrom(k + 1, k))), ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(work)));
                                lapack.HermitianMultiplyAndAddInPlace(triangle, n - k - 1, -Extreme.Mathematics.DoubleComplex.One, matrix.From(k + 1, k + 1), ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(work)), Extreme.Mathematics.DoubleComplex.Zero, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.ColumnFrom(k + 1, k))));
                                matrix[k, k] = matrix[k, k] - lapack.ConjugateDotProduct(n - k - 1, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(work)), ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.ColumnFrom(k + 1, k)))).Re;
                                matrix[k, k - 1] = matrix[k, k - 1] - lapack.ConjugateDotProduct(n - k - 1, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.ColumnFrom(k + 1, k))), ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.ColumnFrom(k + 1, k - 1))));
                                lapack.Copy(n - k - 1, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.ColumnFrom(k + 1, k - 1))), ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(work)));
                                lapack.HermitianMultiplyAndAddInPlace(triangle, n - k - 1, -Extreme.Mathematics.DoubleComplex.One, matrix.From(k + 1, k + 1), ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(work)), Extreme.Mathematics.DoubleComplex.Zero, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.ColumnFrom(k + 1, k - 1))));
                                matrix[k - 1, k - 1] = matrix[k - 1, k - 1] - lapack.ConjugateDotProduct(n - k - 1, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(work)), ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.ColumnFrom(k + 1, k - 1)))).Re;
                            }
                            kstep = 2;
                        }
                        kp = System.Math.Abs(pivots[k]) - 1;
                        condition = kp == k;
                        if (!(condition))
                        {
                            // When kp is the last row, there is nothing below it to swap.
                            condition = kp + 1 >= n;
                            if (!(condition))
                                lapack.Swap(n - kp - 1, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.ColumnFrom(kp + 1, k))), ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.ColumnFrom(kp + 1, kp))));
                            j = k + 1;
                            while (j < kp)
                            {
                                temp = Extreme.Mathematics.DoubleComplex.Conjugate(matrix[j, k]);
                                matrix[j, k] = Extreme.Mathematics.DoubleComplex.Conjugate(matrix[kp, j]);
                                matrix[kp, j] = temp;
                                j++;
                            }
                            matrix[kp, k] = Extreme.Mathematics.DoubleComplex.Conjugate(matrix[kp, k]);
                            temp = matrix[k, k];
                            matrix[k, k] = matrix[kp, kp];
                            matrix[kp, kp] = temp;
                            condition = !(kstep == 2);
                            if (!(condition))
                            {
                                temp = matrix[k, k - 1];
                                matrix[k, k - 1] = matrix[kp, k - 1];
                                matrix[kp, k - 1] = temp;
                            }
                        }
                        k -= kstep;
                    }
                }
            }
        }

        /// <summary>
        /// Estimates the reciprocal 1-norm condition number of a Hermitian matrix factored as
        /// above. anorm must be the 1-norm of the original matrix. rcond is 1 when n = 0. It is 0
        /// when anorm is 0, when a 1x1 pivot is exactly zero, or when the estimated norm of the
        /// inverse is 0. work needs 2n entries.
        /// </summary>
        public static void Zhecon(Extreme.Mathematics.MatrixTriangle triangle, int n, Extreme.Collections.Array2D<Extreme.Mathematics.DoubleComplex> matrix, Extreme.Collections.Array1D<int> pivots, double anorm, out double rcond, Extreme.Collections.Array1D<Extreme.Mathematics.DoubleComplex> work, out int info)
        {
            rcond = 0;
            info = 0;
            bool upper = false;
            int i = 0;
            int kase = 0;
            double ainvnm = 0;
            // isave carries the estimator's state between its reverse-communication calls and must
            // not be touched between them.
            Extreme.Collections.Array1D<int> isave = new Extreme.Collections.Array1D<int>(3);
            int leadingDimension = matrix.LeadingDimension;
            info = 0;
            upper = triangle == Extreme.Mathematics.MatrixTriangle.Upper;
            bool condition = upper || triangle == Extreme.Mathematics.MatrixTriangle.Lower;
            if (!(condition))
                info = -1;
            else
            {
                condition = n >= 0;
                if (!(condition))
                    info = -2;
                else
                {
                    condition = leadingDimension >= System.Math.Max(1, n);
                    if (!(condition))
                        info = -4;
                    else
                    {
                        condition = !(anorm < 0d);
                        if (!(condition))
                            info = -6;
                    }
                }
            }
            condition = info == 0;
            if (!(condition))
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("ZHECON", -info);
            }
            else
            {
                rcond = 0;
                condition = !(n == 0);
                if (!(condition))
                {
                    rcond = 1;
                }
                else
                {
                    // A zero norm returns with rcond still 0 and info still 0. So does an exactly
                    // singular 1x1 pivot found by the scan below.
                    condition = !(anorm <= 0d);
                    if (!(condition))
                        return;
                    condition = !(upper);
                    if (!(condition))
                    {
                        i = n - 1;
                        while (i >= 0)
                        {
                            condition = pivots[i] <= 0 || !(matrix[i, i] == 0d);
                            if (!condition)
                                return;
                            i--;
                        }
                    }
                    else
                    {
                        i = 0;
                        while (i < n)
                        {
                            condition = pivots[i] <= 0 || !(matrix[i, i] == 0d);
                            if (!condition)
                                return;
                            i++;
                        }
                    }
                    // Reverse communication: kase = 0 starts the estimator. Each nonzero kase asks
                    // for the vector in the first n entries of work to be multiplied by the
                    // inverse, and done in place by a triangular solve. Because the matrix is
                    // Hermitian, the solve is the same for either kase. The loop ends when the
                    // estimator sets kase back to 0.
                    kase = 0;
                    while (true)
                    {
                        // work.From(n) is the estimator's scratch space, so it must not overlap
                        // the first n entries.
                        ZLACN2(n, work.From(n), work, ref ainvnm, ref kase, isave);
                        condition = kase == 0;
                        if (condition)
                            break;
                        // This solve assigns info. A pivot that is zero only in its imaginary part
                        // is not caught by the scan above, and a nonzero info from the solve is
                        // passed through.
                        Zhetrs(triangle, n, 1, matrix, pivots, work.AsArray2DFrom(0, n), out info);
                    }
                    condition = ainvnm == 0;
                    if (!(condition))
                    {
                        // rcond = 1 / (||A^-1|| * ||A||), divided in two steps. For example,
                        // ainvnm = 4 and anorm = 5 give rcond = 0.05.
                        rcond = 1 / ainvnm / anorm;
                    }
                }
            }
        }

        /// <summary>
        /// Unblocked reduction of a Hermitian matrix to real symmetric tridiagonal form with
        /// Householder reflectors. On return, d holds the n diagonal entries, offDiagonal the n - 1
        /// off-diagonal entries, and tau the n - 1 reflector scalars. The reflector vectors are
        /// stored in the matrix outside the tridiagonal. tau also serves as scratch space for each
        /// step.
        /// </summary>
        public static void O(Extreme.Mathematics.MatrixTriangle triangle, int n, Extreme.Collections.Array2D<Extreme.Mathematics.DoubleComplex> matrix, Extreme.Collections.Array1D<double> d, Extreme.Collections.Array1D<double> offDiagonal, Extreme.Collections.Array1D<Extreme.Mathematics.DoubleComplex> tau, out int info)
        {
            info = 0;
            Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, Extreme.Mathematics.DoubleComplex> lapack = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool upper = false;
            int i = 0;
            Extreme.Mathematics.DoubleComplex alpha = Extreme.Mathematics.DoubleComplex.Zero;
            Extreme.Mathematics.DoubleComplex taui = Extreme.Mathematics.DoubleComplex.Zero;
            int leadingDimension = matrix.LeadingDimension;
            info = 0;
            upper = triangle == Extreme.Mathematics.MatrixTriangle.Upper;
            bool condition = upper || triangle == Extreme.Mathematics.MatrixTriangle.Lower;
            if (!(condition))
                info = -1;
            else
            {
                condition = n >= 0;
                if (!(condition))
                    info = -2;
                else
                {
                    condition = leadingDimension >= System.Math.Max(1, n);
                    if (!(condition))
                        info = -4;
                }
            }
            condition = info == 0;
            if (!(condition))
            {
                lapack.XERBLA("ZHETD2", -info);
            }
            else
            {
                condition = n > 0;
                if (!(condition))
                    return;
                condition = !(upper);
                if (!(condition))
                {
                    // The diagonal of a Hermitian matrix should be real, so any imaginary
                    // round-off is discarded before it can spread.
                    matrix[n - 1, n - 1] = new Extreme.Mathematics.DoubleComplex(matrix[n - 1, n - 1].Re);
                    i = n - 2;
                    // Upper storage eliminates columns from the last one backward. The reflector
                    // for column i + 1 annihilates entries 0 through i - 1 of that column.
                    while (i >= 0)
                    {
                        alpha = matrix[i, i + 1];
                        ZLARFG(i + 1, ref alpha, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.Column(i + 1))), out taui);
                        // The reflector generator returns a real beta in alpha, and it becomes the
                        // off-diagonal entry.
                        offDiagonal[i] = alpha.Re;
                        condition = !(taui != Extreme.Mathematics.DoubleComplex.Zero);
                        if (!(condition))
                        {
                            // The reflector's leading element is set to 1 so the column can be
                            // used as the vector v while the update runs. The real off-diagonal
                            // value is stored back afterward.
                            matrix[i, i + 1] = Extreme.Mathematics.DoubleComplex.One;
                            // Two-sided update A := H' A H, done as a rank-2 update. x = taui*A*v
                            // is placed in tau. Then w = x - (taui/2)(x'v)v. Then A := A - v w' -
                            // w v'.
                            lapack.HermitianMultiplyAndAddInPlace(triangle, i + 1, taui, matrix, matrix.Column(i + 1), Extreme.Mathematics.DoubleComplex.Zero, tau);
                            alpha = -Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(new Extreme.Mathematics.DoubleComplex(0.5, 0), taui), lapack.ConjugateDotProduct(i + 1, tau, matrix.Column(i + 1)));
                            lapack.MultiplyAndAddInPlace(i + 1, alpha, matrix.Column(i + 1), tau);
                            lapack.HermitianRankUpdate(triangle, i + 1, -Extreme.Mathematics.DoubleComplex.One, matrix.Column(i + 1), tau, matrix);
                        }
                        else
                            matrix[i, i] = new Extreme.Mathematics.DoubleComplex(matrix[i, i].Re);
                        matrix[i, i + 1] = new Extreme.Mathematics.DoubleComplex(offDiagonal[i]);
                        d[i + 1] = matrix[i + 1, i + 1].Re;
                        tau[i] = taui;
                        i--;
                    }
                    d[0] = matrix[0, 0].Re;
                }
                else
                {
                    matrix[0, 0] = new Extreme.Mathematics.DoubleComplex(matrix[0, 0].Re);
                    i = 0;
                    while (i <= n - 2)
                    {
                        alpha = matrix[i + 1, i];
                        // The vector passed starts two rows below the diagonal. min(i + 3, n)
                        // keeps the start inside the matrix on the last step, where the vector is
                        // empty. For example, with n = 4 and i = 2, the start is row 3.
                        ZLARFG(n - i - 1, ref alpha, ((Extreme.Collections.ArraySlice<Extreme.Mathematics.DoubleComplex>)(matrix.ColumnFrom(System.Math.Min(i + 3, n) - 1, i))), out taui);
                        offDiagonal[i] = alpha.Re;
                        condition = !(taui != Extreme.Mathematics.DoubleComplex.Zero);
                        if (!(condition))
                        {
                            matrix[i + 1, i] = Extreme.Mathematics.DoubleComplex.One;
                            lapack.HermitianMultiplyAndAddInPlace(triangle, n - i - 1, taui, matrix.From(i + 1, i + 1), matrix.ColumnFrom(i + 1, i), Extreme.Mathematics.DoubleComplex.Zero, tau.From(i));
                            alpha = -Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(new Extreme.Mathematics.DoubleComplex(0.5, 0), taui), lapack.ConjugateDotProduct(n - i - 1, tau.From(i), matrix.ColumnFrom(i + 1, i)));
                            lapack.MultiplyAndAddInPlace(n - i - 1, alpha, matrix.ColumnFrom(i + 1, i), tau.From(i));
                            lapack.HermitianRankUpdate(triangle, n - i - 1, -Extreme.Mathematics.DoubleComplex.One, matrix.ColumnFrom(i + 1, i), tau.From(i), matrix.From(i + 1, i + 1));
                        }
                        else
                            matrix[i + 1, i + 1] = new Extreme.Mathematics.DoubleComplex(matrix[i + 1, i + 1].Re);
                        matrix[i + 1, i] = new Extreme.Mathematics.DoubleComplex(offDiagonal[i]);
                        d[i] = matrix[i, i].Re;
                        tau[i] = taui;
                        i++;
                    }
                    d[n - 1] = matrix[n - 1, n - 1].Re;
                }
            }
        }

        /// <summary>
        /// Blocked tridiagonal reduction. It computes the same result as the unblocked version,
        /// using panels of blockSize columns and Hermitian rank-2k updates. Calling with workLength
        /// = -1 only stores the optimal work size n * blockSize in work[0]. Otherwise workLength
        /// must be at least 1. A smaller workLength lowers the block size or falls back to the
        /// unblocked code.
        /// </summary>
        public static void O(Extreme.Mathematics.MatrixTriangle triangle, int n, Extreme.Collections.Array2D<Extreme.Mathematics.DoubleComplex> matrix, Extreme.Collections.Array1D<double> d, Extreme.Collections.Array1D<double> offDiagonal, Extreme.Collections.Array1D<Extreme.Mathematics.DoubleComplex> tau, Extreme.Collections.Array1D<Extreme.Mathematics.DoubleComplex> work, int workLength, out int info)
        {
            info = 0;
            Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, Extreme.Mathematics.DoubleComplex> lapack = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool queryOnly = false;
            bool upper = false;
            int i = 0;
            int iinfo = 0;
            int workNeeded = 0;
            int j = 0;
            int kk = 0;
            int ldwork = 0;
            int optimalWork = 0;
            int blockSize = 0;
            int minBlockSize = 0;
            int crossover = 0;
            int leadingDimension = matrix.LeadingDimension;
            info = 0;
            upper = triangle == Extreme.Mathematics.MatrixTriangle.Upper;
            queryOnly = workLength == -1;
            bool condition = upper || triangle == Extreme.Mathematics.MatrixTriangle.Lower;
            if (!(condition))
                info = -1;
            else
            {
                condition = n >= 0;
                if (!(condition))
                    info = -2;
                else
                {
                    condition = leadingDimension >= System.Math.Max(1, n);
                    if (!(condition))
                        info = -4;
                    else
                    {
                        condition = workLength >= 1 || queryOnly;
                        if (!(condition))
                            info = -9;
                    }
                }
            }
            // The optimal size is computed, and written to work[0], only when the arguments are
            // valid, so a query also gets its answer here.
            condition = !(info == 0);
            if (!(condition))
            {
                blockSize = Ilaenv(1, "ZHETRD", Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(triangle).ToString(), n, -1, -1, -1);
                optimalWork = n * blockSize;
                work[0] = new Extreme.Mathematics.DoubleComplex(optimalWork);
            }
            condition = info == 0;
            if (!(condition))
            {
                lapack.XERBLA("ZHETRD", -info);
            }
            else
            {
                condition = !(queryOnly);
                if (!(condition))
                    return;
                condition = !(n == 0);
                if (!(condition))
                {
                    work[0] = new Extreme.Mathematics.DoubleComplex(1);
                }
                else
                {
                    // crossover is the order below which the unblocked code finishes the job. It
                    // starts at n, which means the whole matrix is unblocked.
                    crossover = n;
                    workNeeded = 1;
                    condition = blockSize > 1 && blockSize < n;
                    if (!(condition))
                    {
                        blockSize = 1;
                    }
                    else
                    {
                        // Blocking is used only when n exceeds the crossover returned by Ilaenv(3,
                        // ...), and never below the block size.
                        crossover = System.Math.Max(blockSize, Ilaenv(3, "ZHETRD", Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(triangle).ToString(), n, -1, -1, -1));
                        condition = crossover < n;
                        if (!(condition))
                        {
                            crossover = n;
                        }
                        else
                        {
                            ldwork = n;
                            workNeeded = ldwork * blockSize;
                            condition = workLength >= workNeeded;
                            if (!(condition))
                            {
                                // With too little workspace, the largest block that fits is used.
                                // For example, n = 100 with workLength = 250 gives blockSize = 2.
                                // If that falls below the minimum from Z(2, ...), crossover = n
                                // turns blocking off.
                                blockSize = System.Math.Max(workLength / ldwork, 1);
                                minBlockSize = Ilaenv(2, "ZHETRD", Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(triangle).ToString(), n, -1, -1, -1);
                                condition = blockSize >= minBlockSize;
                                if (!(condition))
                                {
                                    crossover = n;
                                }
                            }
                        }
                    }
                    condition = upper;
                    if (condition)
                    {
                        // kk is the order of the leading block left for the unblocked code, so
                        // that n - kk is a whole number of blocks covering at least n - crossover
                        // columns. For example, n = 100, crossover = 32, blockSize = 32 gives (68
                        // + 31) / 32 = 3 blocks and kk = 4.
                        kk = n - (n - crossover + blockSize - 1) / blockSize * blockSize;
                        i = n - blockSize;
                        // The step is negative, so this loop runs while i >= kk.
                        while (-blockSize > 0 ? i <= kk : i >= kk)
                        {
                            // Reduces the last blockSize columns of the leading i + blockSize
                            // block. The panel reduction also fills the matrix W held in work,
                            // which the rank-2k update below needs, so it must come first.
                            ZLATRD(triangle, i + blockSize, blockSize, matrix, offDiagonal, tau, work.AsArray2DFrom(0, ldwork));
                            // Applies A := A - V W' - W V' to the leading i-by-i block that is
                            // still unreduced.
                            lapack.HermitianRankUpdate(triangle, Extreme.Mathematics.TransposeOperation.None, i, blockSize, -Extreme.Mathematics.DoubleComplex.One, matrix.From(0, i), work.AsArray2DFrom(0, ldwork), 1, matrix);
                            j = i;
                            while (j < i + blockSize)
                            {
                                // The panel reduction left 1 in the superdiagonal positions,
                                // because those entries also serve as reflector vectors. The real
                                // off-diagonal values are restored here.
                                matrix[j - 1, j] = new Extreme.Mathematics.DoubleComplex(offDiagonal[j - 1]);
                                d[j] = matrix[j, j].Re;
                                j++;
                            }
                            i -= blockSize;
                        }
                        O(triangle, kk, matrix, d, offDiagonal, tau, out iinfo);
                    }
                    else
                    {
                        i = 0;
                        // blockSize is positive here, so the loop runs while at least crossover
                        // columns remain after the current block.
                        while (blockSize > 0 ? i <= n - crossover - 1 : i >= n - crossover - 1)
                        {
                            ZLATRD(triangle, n - i, blockSize, matrix.From(i, i), offDiagonal.From(i), tau.From(i), work.AsArray2DFrom(0, ldwork));
                            // The update skips the panel's own rows, because W's rows for the
                            // trailing block begin at offset blockSize in work.
                            lapack.HermitianRankUpdate(triangle, Extreme.Mathematics.TransposeOperation.None, n - i - blockSize, blockSize, -Extreme.Mathematics.DoubleComplex.One, matrix.From(i + blockSize, i), work.AsArray2DFrom(blockSize, ldwork), 1, matrix.From(i + blockSize, i + blockSize));
                            j = i;
                            while (j < i + blockSize)
                            {
                                matrix[j + 1, j] = new Extreme.Mathematics.DoubleComplex(offDiagonal[j]);
                                d[j] = matrix[j, j].Re;
                                j++;
                            }
                            i += blockSize;
                        }
                        O(triangle, n - i, matrix.From(i, i), d.From(i), offDiagonal.From(i), tau.From(i), out iinfo);
                    }
                    // work[0] reports the optimal size from the query, not the size actually used.
                    work[0] = new Extreme.Mathematics.DoubleComplex(optimalWork);
                }
            }
        }
    }
}
