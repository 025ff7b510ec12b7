using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// Double forms of what the symmetric routines (DSYTRD, DSYEVD, DSYCON, the managed
    /// decompositions) call: DLATRD and DSYTRS from GenericLapackRoutines' generic ones, the multiply by the Q of
    /// the tridiagonal reduction (DORMTR, DORMQL, DORM2L), and DLARFT, DTRTI2 and DTRTRI, so that
    /// the double routines use the double BLAS.
    /// </summary>
    internal partial class LapackRoutines
    {
        /// <summary>
        /// DLATRD: reduces nb rows and columns of a symmetric matrix to tridiagonal form and
        /// returns the matrix w needed to update the rest.
        /// </summary>
        public static void DLATRD(MatrixTriangle uplo, int n, int nb, Array2D<double> a, Array1D<double> e, Array1D<double> tau, Array2D<double> w)
        {
            int i, iw;
            double alpha = 0.0;
            int lda = a.LeadingDimension;
            int ldw = w.LeadingDimension;
            if (!(n > 0))
            {
                return;
            }
            if (uplo == MatrixTriangle.Upper)
            {
                // The upper case works on the last nb columns, from right to left. iw is the
                // matching column of w.
                for (i = n - 1; !(i < n - nb); i--)
                {
                    iw = i - n + nb;
                    // First, the column is updated with the reflectors already produced in this
                    // panel, before its own reflector is generated.
                    if (!(i + 1 >= n))
                    {
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, i + 1, n - i - 1, (-1.0), a.From(0, i + 1), w.RowFrom(i, iw + 1), 1.0, (ArraySlice<double>)a.Column(i));
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, i + 1, n - i - 1, (-1.0), w.From(0, iw + 1), a.RowFrom(i, i + 1), 1.0, (ArraySlice<double>)a.Column(i));
                    }
                    if (!(i + 1 <= 1))
                    {
                        // This generates the reflector that zeroes column i above row i-1. The
                        // scale factor goes into tau.
                        O(i, ref a.Values[a.GetIndex(i - 1, i)], (ArraySlice<double>)a.Column(i), out tau.Values[tau.GetIndex(i - 1)]);
                        // The off-diagonal value is saved in e before being replaced by 1, so
                        // the column can serve directly as the reflector vector.
                        e[i - 1] = a[i - 1, i];
                        a[i - 1, i] = 1.0;
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.SymmetricMultiplyAndAddInPlace(MatrixTriangle.Upper, i, 1.0, a, (ArraySlice<double>)a.Column(i), 0.0, (ArraySlice<double>) w.Column(iw));
                        if (!(i + 1 >= n))
                        {
                            Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.Transpose, i, n - i - 1, 1.0, w.From(0, iw + 1), (ArraySlice<double>)a.Column(i), 0.0, (ArraySlice<double>)w.ColumnFrom(i + 1, iw));
                            Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, i, n - i - 1, (-1.0), a.From(0, i + 1), (ArraySlice<double>)w.ColumnFrom(i + 1, iw), 1.0, (ArraySlice<double>)w.Column(iw));
                            Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.Transpose, i, n - i - 1, 1.0, a.From(0, i + 1), (ArraySlice<double>)a.Column(i), 0.0,
                                (ArraySlice<double>)w.ColumnFrom(i + 1, iw));
                            Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, i, n - i - 1, (-1.0), w.From(0, iw + 1), (ArraySlice<double>)w.ColumnFrom(i + 1, iw), 1.0,
                                (ArraySlice<double>)w.Column(iw));
                        }
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyInPlace(i, tau[i - 1], (ArraySlice<double>)w.Column(iw));
                        // Here alpha = -0.5 * tau * (w·v). Adding alpha*v to w makes the later
                        // symmetric rank-2 update exact.
                        alpha = (-((((double)(0.5)) * tau[i - 1]) * Extreme.Mathematics.CoreImplementations.LinearAlgebra.DotProduct(i, (ArraySlice<double>)w.Column(iw), (ArraySlice<double>)a.Column(i))));
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(i, alpha, (ArraySlice<double>)a.Column(i), (ArraySlice<double>)w.Column(iw));
                    }
                }
            }
            else
            {
                // The lower case moves left to right through the first nb columns.
                for (i = 0; !(i >= nb); i++)
                {
                    Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, n - i, i, (-1.0), a.From(i, 0), w.Row(i), 1.0, (ArraySlice<double>)a.ColumnFrom(i, i));
                    Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, n - i, i, (-1.0), w.From(i, 0), a.Row(i), 1.0, (ArraySlice<double>)a.ColumnFrom(i, i));
                    if (!(i + 1 >= n))
                    {
                        // The reflector zeroes rows from min(i+3,n)-1 downward. Near the last rows
                        // that slice is empty.
                        O(n - i - 1, ref a.Values[a.GetIndex(i + 1, i)], (ArraySlice<double>)a.ColumnFrom(Math.Min(i + 3, n) - 1, i), out tau.Values[tau.GetIndex(i)]);
                        e[i] = a[i + 1, i];
                        a[i + 1, i] = 1.0;
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.SymmetricMultiplyAndAddInPlace(MatrixTriangle.Lower, n - i - 1, 1.0, a.From(i + 1, i + 1), (ArraySlice<double>)a.ColumnFrom(i + 1, i),
                            0.0, (ArraySlice<double>)w.ColumnFrom(i + 1, i));
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.Transpose, n - i - 1, i, 1.0, w.From(i + 1, 0), (ArraySlice<double>)a.ColumnFrom(i + 1, i), 0.0, (ArraySlice<double>)w.Column(i));
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, n - i - 1, i, (-1.0), a.From(i + 1, 0), (ArraySlice<double>)w.Column(i), 1.0, (ArraySlice<double>)w.ColumnFrom(i + 1, i));
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.Transpose, n - i - 1, i, 1.0, a.From(i + 1, 0), (ArraySlice<double>)a.ColumnFrom(i + 1, i), 0.0,
                            (ArraySlice<double>)w.Column(i));
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, n - i - 1, i, (-1.0), w.From(i + 1, 0), (ArraySlice<double>)w.Column(i), 1.0,
                            (ArraySlice<double>)w.ColumnFrom(i + 1, i));
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyInPlace(n - i - 1, tau[i], (ArraySlice<double>)w.ColumnFrom(i + 1, i));
                        alpha = (-((((double)(0.5)) * tau[i]) * Extreme.Mathematics.CoreImplementations.LinearAlgebra.DotProduct(n - i - 1, (ArraySlice<double>)w.ColumnFrom(i + 1, i), (ArraySlice<double>)a.ColumnFrom(i + 1, i))));
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n - i - 1, alpha, (ArraySlice<double>)a.ColumnFrom(i + 1, i), (ArraySlice<double>)w.ColumnFrom(i + 1, i));
                    }
                }
            }
            return;
        }

        /// <summary>
        /// DSYTRS: the solve using a symmetric indefinite factorization.
        /// </summary>
        public static void Dsytrs(MatrixTriangle triangle, int order, int rhsCount, Array2D<double> factor, Array1D<int> pivots,
            Array2D<double> rhs, out int info)
        {
            info = 0;
            bool upper = default(bool);
            int j = 0;
            int index = 0;
            int pivot = 0;
            var scaledSecond = 0.0;
            var scaledFirst = 0.0;
            var offDiagonal = 0.0;
            var secondValue = 0.0;
            var firstValue = 0.0;
            var denominator = 0.0;
            int factorLeadingDimension = factor.LeadingDimension;
            int rhsLeadingDimension = rhs.LeadingDimension;
            info = 0;
            upper = triangle == MatrixTriangle.Upper;
            if (!(upper || triangle == MatrixTriangle.Lower))
                info = -1;
            else if (!(order >= 0))
                info = -2;
            else if (!(rhsCount >= 0))
                info = -3;
            else if (!(factorLeadingDimension >= Math.Max(1, order)))
                info = -5;
            else if (!(rhsLeadingDimension >= Math.Max(1, order)))
                info = -8;
            if (!(info == 0))
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DSYTRS", -info);
                return;
            }
            // An empty matrix or no right-hand sides leaves rhs unchanged.
            if (order == 0 || rhsCount == 0)
                return;
            // With an upper factor A = U*D*U^T, the first pass solves U*D*X = B from the last row
            // back, and the second pass solves U^T*X = that result from the first row forward.
            if (upper)
            {
                index = order - 1;
                while (index + 1 >= 1)
                {
                    // A positive pivot entry marks a 1 by 1 block; its value is the 1-based row
                    // that was swapped with this one.
                    if (!(pivots[index] <= 0))
                    {
                        pivot = pivots[index] - 1;
                        if (!(pivot == index))
                            Extreme.Mathematics.CoreImplementations.LinearAlgebra.Swap(rhsCount, rhs.Row(index), rhs.Row(pivot));
                        // Removing this row's contribution from the rows above it must happen
                        // after the swap and before the scaling by the diagonal.
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.RankUpdate(index, rhsCount, (-1.0), (ArraySlice<double>)factor.Column(index
                        ), rhs.Row(index), rhs.From(0, 0));
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyInPlace(rhsCount, (1.0 / factor[index, index]), rhs.Row(
                            index));
                        index--;
                    }
                    else
                    {
                        // A negative entry marks a 2 by 2 block taking rows index-1 and index; the
                        // row to swap is -pivot minus one, and it goes with row index-1.
                        pivot = -pivots[index] - 1;
                        if (!(pivot + 1 == index))
                            Extreme.Mathematics.CoreImplementations.LinearAlgebra.Swap(rhsCount, rhs.Row(index - 1), rhs.Row(pivot));
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.RankUpdate(index + -1, rhsCount, (-1.0), (ArraySlice<double>)factor.Column(index), rhs.Row(index), rhs.From(0, 0));
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.RankUpdate(index + -1, rhsCount, (-1.0), (ArraySlice<double>)factor.Column(index - 1), rhs.Row(index - 1), rhs.From(0, 0));
                        // The 2 by 2 block is inverted by dividing everything by the off-diagonal
                        // first, which keeps the numbers in range. With d1 and d2 the scaled
                        // diagonals, the result is ((d2*b1 - b2), (d1*b2 - b1)) over (d1*d2 - 1),
                        // each b also divided by the off-diagonal.
                        offDiagonal = factor[index - 1, index];
                        scaledFirst = (factor[index - 1, index - 1] / offDiagonal);
                        scaledSecond = (factor[index, index] / offDiagonal);
                        denominator = ((scaledFirst * scaledSecond) - 1.0);
                        for (j = 0; j < rhsCount; j++)
                        {
                            firstValue = (rhs[index - 1, j] / offDiagonal);
                            secondValue = (rhs[index, j] / offDiagonal);
                            rhs[index - 1, j] = (((scaledSecond * firstValue) - secondValue) / denominator);
                            rhs[index, j] = (((scaledFirst * secondValue) - firstValue) / denominator);
                        }
                        index += -2;
                    }
                }
                // The forward pass undoes the row swaps in reverse order of the first pass, so
                // each swap comes after the row has been updated.
                index = 0;
                while (index + 1 <= order)
                {
                    if (!(pivots[index] <= 0))
                    {
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.Transpose, index, rhsCount, (-1.0), rhs, (ArraySlice<double>)factor.Column(index), 1.0, rhs.Row(index)
                        );
                        pivot = pivots[index] - 1;
                        if (!(pivot == index))
                            Extreme.Mathematics.CoreImplementations.LinearAlgebra.Swap(rhsCount, rhs.Row(index), rhs.Row(pivot));
                        index++;
                    }
                    else
                    {
                        // For a 2 by 2 block both rows are updated from the rows above before the
                        // swap, and the swap uses the pivot entry stored at the first of the two
                        // rows.
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.Transpose, index, rhsCount, (-1.0), rhs, (ArraySlice<double>)factor.Column(index), 1.0, rhs.Row(index)
                        );
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.Transpose, index, rhsCount, (-1.0), rhs, (ArraySlice<double>)factor.Column(index + 1), 1.0, rhs.Row(index + 1)
                        );
                        pivot = -pivots[index] - 1;
                        if (!(pivot == index))
                            Extreme.Mathematics.CoreImplementations.LinearAlgebra.Swap(rhsCount, rhs.Row(index), rhs.Row(pivot));
                        index += 2;
                    }
                }
            }
            else
            {
                // With a lower factor A = L*D*L^T, the first pass goes forward through L*D and the
                // second goes backward through L^T.
                index = 0;
                while (index + 1 <= order)
                {
                    if (!(pivots[index] <= 0))
                    {
                        pivot = pivots[index] - 1;
                        if (!(pivot == index))
                            Extreme.Mathematics.CoreImplementations.LinearAlgebra.Swap(rhsCount, rhs.Row(index), rhs.Row(pivot));
                        // The last row has no rows below it, so the update is skipped.
                        if (!(index + 1 >= order))
                            Extreme.Mathematics.CoreImplementations.LinearAlgebra.RankUpdate(order - index - 1, rhsCount, (-1.0)
                                , (ArraySlice<double>)factor.ColumnFrom(index + 1, index), rhs.Row(index), rhs.From(index + 1, 0));
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyInPlace(rhsCount, (1.0 / factor[index, index]), rhs.Row(
                            index));
                        index++;
                    }
                    else
                    {
                        pivot = -pivots[index] - 1;
                        // For a 2 by 2 block in the lower case, the interchange goes with the
                        // second row, index+1.
                        if (!(pivot + 1 == index + 2))
                            Extreme.Mathematics.CoreImplementations.LinearAlgebra.Swap(rhsCount, rhs.Row(index + 1), rhs.Row(pivot));
                        // The update of the rows below is needed only when at least one row lies
                        // below the 2 by 2 block.
                        if (!(index + 1 >= order - 1))
                        {
                            Extreme.Mathematics.CoreImplementations.LinearAlgebra.RankUpdate(order - index - 2, rhsCount, (-1.0), (ArraySlice<double>)factor.ColumnFrom(index + 2, index), rhs.Row(index), rhs
                                .From(index + 2, 0));
                            Extreme.Mathematics.CoreImplementations.LinearAlgebra.RankUpdate(order - index - 2, rhsCount, (-1.0), (ArraySlice<double>)factor.ColumnFrom(index + 2, index + 1), rhs.Row(
                                    index + 1), rhs.From(index + 2, 0));
                        }
                        offDiagonal = factor[index + 1, index];
                        scaledFirst = (factor[index, index] / offDiagonal);
                        scaledSecond = (factor[index + 1, index + 1] / offDiagonal);
                        denominator = ((scaledFirst * scaledSecond) - 1.0);
                        for (j = 0; j < rhsCount; j++)
                        {
                            firstValue = (rhs[index, j] / offDiagonal);
                            secondValue = (rhs[index + 1, j] / offDiagonal);
                            rhs[index, j] = (((scaledSecond * firstValue) - secondValue) / denominator);
                            rhs[index + 1, j] = (((scaledFirst * secondValue) - firstValue) / denominator);
                        }
                        index += 2;
                    }
                }
                // The backward pass goes from the last row to the first, undoing the row
                // interchanges as it goes.
                index = order - 1;
                while (index + 1 >= 1)
                {
                    if (!(pivots[index] <= 0))
                    {
                        if (!(index + 1 >= order))
                            Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.Transpose, order - index -
                                1, rhsCount, (-1.0), rhs.From(index + 1, 0), (ArraySlice<double>)factor.ColumnFrom(index + 1
                                , index), 1.0, rhs.Row(index));
                        pivot = pivots[index] - 1;
                        if (!(pivot == index))
                            Extreme.Mathematics.CoreImplementations.LinearAlgebra.Swap(rhsCount, rhs.Row(index), rhs.Row(pivot));
                        index--;
                    }
                    else
                    {
                        // For a 2 by 2 block the loop stands on its second row, so rows index and
                        // index-1 are both updated from the rows below it.
                        if (!(index + 1 >= order))
                        {
                            Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.Transpose, order - index -
                                1, rhsCount, (-1.0), rhs.From(index + 1, 0), (ArraySlice<double>)factor.ColumnFrom(index + 1, index), 1.0, rhs.Row(index));
                            Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.Transpose, order - index -
                                1, rhsCount, (-1.0), rhs.From(index + 1, 0), (ArraySlice<double>)factor.ColumnFrom(index + 1, index - 1), 1.0, rhs.Row(index - 1));
                        }
                        pivot = -pivots[index] - 1;
                        if (!(pivot == index))
                            Extreme.Mathematics.CoreImplementations.LinearAlgebra.Swap(rhsCount, rhs.Row(index), rhs.Row(pivot));
                        index += -2;
                    }
                }
            }
        }

        /// <summary>
        /// DORM2L: overwrites c by Q c, Q' c, c Q or c Q', where Q = H(k) ... H(2) H(1) is the
        /// product of the k reflectors of a QL factorization (DGEQLF), stored in the last rows of
        /// the columns of a. Unblocked; work holds n (side Left) or m (Right) entries.
        /// </summary>
        public static void DORM2L(MatrixOperationSide side, TransposeOperation trans, int m, int n, int k,
            Array2D<double> a, Array1D<double> tau, Array2D<double> c, Array1D<double> work, out int info)
        {
            info = 0;
            bool left = side == MatrixOperationSide.Left;
            bool notran = trans == TransposeOperation.None;
            int nq = left ? m : n;
            if (!left && side != MatrixOperationSide.Right)
                info = -1;
            else if (!notran && trans != TransposeOperation.Transpose)
                info = -2;
            else if (m < 0)
                info = -3;
            else if (n < 0)
                info = -4;
            else if (k < 0 || k > nq)
                info = -5;
            else if (a.LeadingDimension < Math.Max(1, nq))
                info = -7;
            else if (c.LeadingDimension < Math.Max(1, m))
                info = -10;
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DORM2L", -info);
                return;
            }
            if (m == 0 || n == 0 || k == 0) return;

            int i1, i2, i3;
            if (left && notran || !left && !notran)
            {
                i1 = 1; i2 = k; i3 = 1;
            }
            else
            {
                i1 = k; i2 = 1; i3 = -1;
            }
            int mi = m, ni = n;
            for (int i = i1; i3 > 0 ? i <= i2 : i >= i2; i += i3)
            {
                // H(i) or H(i)^H is applied to c(1:m-k+i, 1:n) or c(1:m, 1:n-k+i).
                if (left)
                    mi = m - k + i;
                else
                    ni = n - k + i;
                double taui = notran ? tau[i - 1] : tau[i - 1];
                double aii = a[nq - k + i - 1, i - 1];
                a[nq - k + i - 1, i - 1] = 1.0;
                DLARF(side, mi, ni, (ArraySlice<double>)a.Column(i - 1), taui, c, work);
                a[nq - k + i - 1, i - 1] = aii;
            }
        }

        /// <summary>
        /// DORMQL: DORM2L blocked: the reflectors are applied nb at a time as block reflectors
        /// (DLARFT and DLARFB, backward and columnwise). lwork -1 only returns the optimal
        /// workspace size in work[0].
        /// </summary>
        public static void DORMQL(MatrixOperationSide side, TransposeOperation trans, int m, int n, int k,
            Array2D<double> a, Array1D<double> tau, Array2D<double> c, Array1D<double> work, int lwork, out int info)
        {
            const int nbmax = 64;
            info = 0;
            bool left = side == MatrixOperationSide.Left;
            bool notran = trans == TransposeOperation.None;
            bool lquery = lwork == -1;
            int nq = left ? m : n;
            int nw = left ? Math.Max(1, n) : Math.Max(1, m);
            if (!left && side != MatrixOperationSide.Right)
                info = -1;
            else if (!notran && trans != TransposeOperation.Transpose)
                info = -2;
            else if (m < 0)
                info = -3;
            else if (n < 0)
                info = -4;
            else if (k < 0 || k > nq)
                info = -5;
            else if (a.LeadingDimension < Math.Max(1, nq))
                info = -7;
            else if (c.LeadingDimension < Math.Max(1, m))
                info = -10;
            else if (lwork < nw && !lquery)
                info = -12;

            int nb = 1, lwkopt = 1;
            string opts = ManagedLapack.ToLapackChar(side).ToString() + ManagedLapack.ToLapackChar(trans).ToString();
            if (info == 0)
            {
                if (m == 0 || n == 0)
                    lwkopt = 1;
                else
                {
                    nb = Math.Min(nbmax, Ilaenv(1, "DORMQL", opts, m, n, k, -1));
                    lwkopt = nw * nb;
                }
                work[0] = lwkopt;
            }
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DORMQL", -info);
                return;
            }
            if (lquery) return;
            if (m == 0 || n == 0) return;

            int nbmin = 2;
            int ldwork = nw;
            if (nb > 1 && nb < k)
            {
                if (lwork < lwkopt)
                {
                    nb = lwork / ldwork;
                    nbmin = Math.Max(2, Ilaenv(2, "DORMQL", opts, m, n, k, -1));
                }
            }

            if (nb < nbmin || nb >= k)
            {
                DORM2L(side, trans, m, n, k, a, tau, c, work, out int iinfo);
            }
            else
            {
                var t = new Array2D<double>(nbmax, nbmax);
                int i1, i2, i3;
                if (left && notran || !left && !notran)
                {
                    i1 = 1; i2 = k; i3 = nb;
                }
                else
                {
                    i1 = ((k - 1) / nb) * nb + 1; i2 = 1; i3 = -nb;
                }
                int mi = m, ni = n;
                for (int i = i1; i3 > 0 ? i <= i2 : i >= i2; i += i3)
                {
                    int ib = Math.Min(nb, k - i + 1);
                    // The triangular factor of the block reflector H = H(i+ib-1) ... H(i+1) H(i).
                    DLARFT('B', 'C', nq - k + i + ib - 1, ib, a.From(0, i - 1), tau.From(i - 1), t);
                    // H or H^H is applied to c(1:m-k+i+ib-1, 1:n) or c(1:m, 1:n-k+i+ib-1).
                    if (left)
                        mi = m - k + i + ib - 1;
                    else
                        ni = n - k + i + ib - 1;
                    V(side, trans, 'B', 'C', mi, ni, ib, a.From(0, i - 1), t, c, work.AsArray2DFrom(0, ldwork));
                }
            }
            work[0] = lwkopt;
        }

        /// <summary>
        /// DORMTR: overwrites c by Q c, Q' c, c Q or c Q', where Q is the orthogonal matrix of
        /// DSYTRD's reduction of a symmetric matrix to tridiagonal form (uplo as given to DSYTRD:
        /// Upper means reflectors of a QL form, Lower of a QR form). lwork -1 only returns the
        /// optimal workspace size in work[0].
        /// </summary>
        public static void DORMTR(MatrixOperationSide side, MatrixTriangle uplo, TransposeOperation trans, int m, int n,
            Array2D<double> a, Array1D<double> tau, Array2D<double> c, Array1D<double> work, int lwork, out int info)
        {
            info = 0;
            bool left = side == MatrixOperationSide.Left;
            bool upper = uplo == MatrixTriangle.Upper;
            bool lquery = lwork == -1;
            int nq = left ? m : n;
            int nw = left ? Math.Max(1, n) : Math.Max(1, m);
            if (!left && side != MatrixOperationSide.Right)
                info = -1;
            else if (!upper && uplo != MatrixTriangle.Lower)
                info = -2;
            else if (trans != TransposeOperation.None && trans != TransposeOperation.Transpose)
                info = -3;
            else if (m < 0)
                info = -4;
            else if (n < 0)
                info = -5;
            else if (a.LeadingDimension < Math.Max(1, nq))
                info = -7;
            else if (c.LeadingDimension < Math.Max(1, m))
                info = -10;
            else if (lwork < nw && !lquery)
                info = -12;

            int lwkopt = 1;
            if (info == 0)
            {
                string opts = ManagedLapack.ToLapackChar(side).ToString() + ManagedLapack.ToLapackChar(trans).ToString();
                int nb;
                if (upper)
                    nb = left ? Ilaenv(1, "DORMQL", opts, m - 1, n, m - 1, -1) : Ilaenv(1, "DORMQL", opts, m, n - 1, n - 1, -1);
                else
                    nb = left ? Ilaenv(1, "DORMQR", opts, m - 1, n, m - 1, -1) : Ilaenv(1, "DORMQR", opts, m, n - 1, n - 1, -1);
                lwkopt = nw * nb;
                work[0] = lwkopt;
            }
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DORMTR", -info);
                return;
            }
            if (lquery) return;

            if (m == 0 || n == 0 || nq == 1)
            {
                work[0] = 1.0;
                return;
            }
            int mi, ni;
            if (left)
            {
                mi = m - 1;
                ni = n;
            }
            else
            {
                mi = m;
                ni = n - 1;
            }
            int iinfo;
            if (upper)
            {
                // Q from ZHETRD with uplo Upper.
                DORMQL(side, trans, mi, ni, nq - 1, a.From(0, 1), tau, c, work, lwork, out iinfo);
            }
            else
            {
                // Q from ZHETRD with uplo Lower.
                int i1 = left ? 1 : 0;
                int i2 = left ? 0 : 1;
                DORMQR(side, trans, mi, ni, nq - 1, a.From(1, 0), tau, c.From(i1, i2), work, lwork, out iinfo);
            }
            work[0] = lwkopt;
        }

        /// <summary>
        /// DTRTI2: inverts the uplo triangle of a in place, unblocked.
        /// </summary>
        public static void DTRTI2(MatrixTriangle uplo, MatrixDiagonal diag, int n, Array2D<double> a, out int info)
        {
            var blas = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool upper = uplo == MatrixTriangle.Upper;
            bool nounit = diag == MatrixDiagonal.NonUnitDiagonal;
            info = 0;
            if (!upper && uplo != MatrixTriangle.Lower) info = -1;
            else if (!nounit && diag != MatrixDiagonal.UnitDiagonal) info = -2;
            else if (n < 0) info = -3;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -5;
            if (info != 0)
            {
                blas.XERBLA("DTRTI2", -info);
                return;
            }
            if (upper)
            {
                for (int j = 0; j < n; j++)
                {
                    double ajj;
                    if (nounit)
                    {
                        a[j, j] = (1.0 / a[j, j]);
                        ajj = (-a[j, j]);
                    }
                    else
                    {
                        ajj = -1.0;
                    }
                    // Column j above the diagonal becomes -a(j,j) times the inverse so far
                    // applied to it.
                    blas.TriangularMultiplyInPlace(MatrixTriangle.Upper, TransposeOperation.None, diag, j, a, a.Column(j));
                    blas.MultiplyInPlace(j, ajj, a.Column(j));
                }
            }
            else
            {
                for (int j = n - 1; j >= 0; j--)
                {
                    double ajj;
                    if (nounit)
                    {
                        a[j, j] = (1.0 / a[j, j]);
                        ajj = (-a[j, j]);
                    }
                    else
                    {
                        ajj = -1.0;
                    }
                    if (j < n - 1)
                    {
                        blas.TriangularMultiplyInPlace(MatrixTriangle.Lower, TransposeOperation.None, diag, n - j - 1, a.From(j + 1, j + 1), a.ColumnFrom(j + 1, j));
                        blas.MultiplyInPlace(n - j - 1, ajj, a.ColumnFrom(j + 1, j));
                    }
                }
            }
        }

        /// <summary>
        /// DTRTRI: inverts the uplo triangle of a in place. info &gt; 0 is the one-based index of
        /// a zero diagonal entry, in which case a is left unchanged.
        /// </summary>
        public static void Dtrtri(MatrixTriangle uplo, MatrixDiagonal diag, int n, Array2D<double> a, out int info)
        {
            var blas = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool upper = uplo == MatrixTriangle.Upper;
            bool nounit = diag == MatrixDiagonal.NonUnitDiagonal;
            info = 0;
            if (!upper && uplo != MatrixTriangle.Lower) info = -1;
            else if (!nounit && diag != MatrixDiagonal.UnitDiagonal) info = -2;
            else if (n < 0) info = -3;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -5;
            if (info != 0)
            {
                blas.XERBLA("DTRTRI", -info);
                return;
            }
            if (n == 0) return;
            if (nounit)
            {
                for (int i = 0; i < n; i++)
                {
                    if ((a[i, i] == 0.0))
                    {
                        info = i + 1;
                        return;
                    }
                }
            }
            string options = ManagedLapack.ToLapackChar(uplo).ToString() + ManagedLapack.ToLapackChar(diag).ToString();
            int nb = Ilaenv(1, "DTRTRI", options, n, -1, -1, -1);
            if (nb <= 1 || nb >= n)
            {
                DTRTI2(uplo, diag, n, a, out info);
                return;
            }
            if (upper)
            {
                for (int j = 0; j < n; j += nb)
                {
                    int jb = Math.Min(nb, n - j);
                    // Rows 0..j-1 of the block column: multiply by the inverse of the leading
                    // triangle, then solve with the diagonal block.
                    blas.TriangularMultiplyInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.None, diag, j, jb, 1.0, a, a.From(0, j));
                    blas.TriangularSolveInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, TransposeOperation.None, diag, j, jb, -1.0, a.From(j, j), a.From(0, j));
                    DTRTI2(MatrixTriangle.Upper, diag, jb, a.From(j, j), out info);
                }
            }
            else
            {
                int nn = ((n - 1) / nb) * nb;
                for (int j = nn; j >= 0; j -= nb)
                {
                    int jb = Math.Min(nb, n - j);
                    if (j + jb < n)
                    {
                        blas.TriangularMultiplyInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.None, diag, n - j - jb, jb, 1.0, a.From(j + jb, j + jb), a.From(j + jb, j));
                        blas.TriangularSolveInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.None, diag, n - j - jb, jb, -1.0, a.From(j, j), a.From(j + jb, j));
                    }
                    DTRTI2(MatrixTriangle.Lower, diag, jb, a.From(j, j), out info);
                }
            }
        }

        /// <summary>
        /// DLARFT: forms the k by k triangular factor t of the block reflector H = I - V T V'
        /// from the k reflectors stored in v (by columns for storev 'C', by rows for 'R') and
        /// their scalars tau; direct 'F' gives H = H(1)...H(k) with t upper triangular, 'B' gives
        /// H = H(k)...H(1) with t lower triangular.
        /// </summary>
        public static void DLARFT(char direct, char storev, int n, int k, Array2D<double> v, Array1D<double> tau, Array2D<double> t)
        {
            if (n == 0) return;
            var blas = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool columnwise = storev == 'C';
            if (direct == 'F')
            {
                for (int i = 0; i < k; i++)
                {
                    if ((tau[i] == 0.0))
                    {
                        for (int j = 0; j <= i; j++)
                            t[j, i] = 0.0;
                        continue;
                    }
                    double vii = v[i, i];
                    v[i, i] = 1.0;
                    double minusTau = (-tau[i]);
                    if (columnwise)
                        blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, n - i, i, minusTau, v.From(i, 0), v.ColumnFrom(i, i), 0.0, t.Column(i));
                    else
                        blas.MultiplyAndAddInPlace(TransposeOperation.None, i, n - i, minusTau, v.From(0, i), v.RowFrom(i, i), 0.0, t.Column(i));
                    v[i, i] = vii;
                    blas.TriangularMultiplyInPlace(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, i, t, t.Column(i));
                    t[i, i] = tau[i];
                }
            }
            else
            {
                for (int i = k - 1; i >= 0; i--)
                {
                    if ((tau[i] == 0.0))
                    {
                        for (int j = i; j < k; j++)
                            t[j, i] = 0.0;
                        continue;
                    }
                    if (i < k - 1)
                    {
                        double minusTau = (-tau[i]);
                        if (columnwise)
                        {
                            double vii = v[n - k + i, i];
                            v[n - k + i, i] = 1.0;
                            blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, n - k + i + 1, k - i - 1, minusTau, v.From(0, i + 1), v.Column(i), 0.0, t.ColumnFrom(i + 1, i));
                            v[n - k + i, i] = vii;
                        }
                        else
                        {
                            double vii = v[i, n - k + i];
                            v[i, n - k + i] = 1.0;
                            blas.MultiplyAndAddInPlace(TransposeOperation.None, k - i - 1, n - k + i + 1, minusTau, v.From(i + 1, 0), v.Row(i), 0.0, t.ColumnFrom(i + 1, i));
                            v[i, n - k + i] = vii;
                        }
                        blas.TriangularMultiplyInPlace(MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, k - i - 1, t.From(i + 1, i + 1), t.ColumnFrom(i + 1, i));
                    }
                    t[i, i] = tau[i];
                }
            }
        }
    }
}
