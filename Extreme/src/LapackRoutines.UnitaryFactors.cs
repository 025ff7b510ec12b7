using System;
using Extreme.Collections;
using Extreme.Mathematics;
using static Extreme.Mathematics.CoreImplementations;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra.Implementation;
using static Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack;

namespace Extreme
{
    internal partial class LapackRoutines
    {
        /// <summary>
        /// Generates an <em>m</em>-by-<em>n</em> matrix <em>q</em> with orthonormal columns, defined as the
        /// first <em>n</em> columns of a product of <em>k</em> elementary reflectors returned by QR factorization.
        /// </summary>
        /// <param name="m">The number of rows of <em>q</em>.</param>
        /// <param name="n">The number of columns of <em>q</em>.</param>
        /// <param name="k">The number of elementary reflectors.</param>
        /// <param name="a">On entry, the elementary reflectors returned by QR factorization.
        /// On exit, the matrix <em>q</em>.</param>
        /// <param name="tau">The scalars that define the elementary reflectors.</param>
        /// <param name="work">The workspace array.</param>
        /// <param name="workLength">Workspace length.</param>
        /// <param name="info">Operation info.</param>
        public static void BB(int m, int n, int k,
            Array2D<DoubleComplex> a, Array1D<DoubleComplex> tau,
            Array1D<DoubleComplex> work, int workLength, out int info)
        {
            info = 0;
            bool lquery = false;
            int i = 0;
            int j = 0;
            int nb = 0;
            int nbmin = 0;
            int nx = 0;
            int ib = 0;
            int lwkopt = 0;
            int ki = 0;
            int kk = 0;
            int iws = 0;
            int ldwork = 0;
            int iinfo_ = 0;
            int lda = a.LeadingDimension;

            info = 0;
            // Z(1, ...) is the blocking-size lookup; the optimal workspace is n columns times that
            // block size and is reported in work[0] even if validation later fails.
            nb = Ilaenv(1, "ZUNGQR", " ", m, n, k, -1);
            lwkopt = Math.Max(1, n) * nb;
            work[0] = new DoubleComplex(lwkopt);
            // A workLength of -1 marks a workspace-size query: arguments are still checked, but
            // nothing is computed and only work[0] is written.
            lquery = workLength == -1;
            if (m < 0)
            {
                info = -1;
            }
            else if (n < 0 | n > m)
            {
                info = -2;
            }
            else if (k < 0 | k > n)
            {
                info = -3;
            }
            else if (lda < Math.Max(1, m))
            {
                info = -5;
            }
            else if ((workLength < Math.Max(1, n)) & !lquery)
            {
                info = -8;
            }

            // Errors are reported through LinearAlgebra.XERBLA with the positive position of the
            // offending argument; info keeps the negative value.
            if (info != 0)
            {
                LinearAlgebra.XERBLA("ZUNGQR", -info);
                return;
            }
            else if (lquery)
            {
                return;
            }

            // Quick return if possible
            if (n <= 0)
            {
                // With no columns to form, one element of workspace is reported as enough.
                work[0] = new DoubleComplex(1.0);
                return;
            }

            nbmin = 2;
            nx = 0;
            // The unblocked path needs only n elements of workspace; iws grows to n*nb only if the
            // blocked path is chosen.
            iws = n;
            if ((nb > 1) & (nb < k))
            {

                // Determine when to cross over from blocked to unblocked code.
                nx = Math.Max(0, Ilaenv(3, "ZUNGQR", " ", m, n, k, -1));
                if (nx < k)
                {

                    // Determine if workspace is large enough for blocked code.
                    ldwork = n;
                    iws = ldwork * nb;
                    if (workLength < iws)
                    {
                        // Not enough workspace to use optimal NB: reduce NB and
                        // determine the minimum value of NB.
                        nb = workLength / ldwork;
                        nbmin = Math.Max(2, Ilaenv(2, "ZUNGQR", " ", m, n, k, -1));
                    }
                }
            }

            // The blocked path needs a usable block size, at least two reflectors per block, and a
            // crossover point below k.
            if ((nb >= nbmin) & (nb < k) & (nx < k))
            {

                // The first kk columns are handled by the blocked method,
                // the last block by the unblocked one.
                ki = ((k - nx - 1) / nb) * nb;
                kk = Math.Min(k, ki + nb);

                // Set A(1:kk,kk+1:n) to zero.
                for (j = kk; j <= n - 1; j++)
                {
                    // The trailing columns are built by the unblocked call below from row kk down,
                    // so their upper kk rows must be zero first.
                    ArrayKernels.O<DoubleComplex>(kk, DoubleComplex.Zero, a.Column(j));
                }
            }
            else
            {
                kk = 0;
            }

            if (kk < n)
            {

                // Use unblocked code for the last or only block.
                AB(m - kk, n - kk, k - kk, a.From(kk, kk), tau.From(kk), work, out iinfo_);
            }

            if (kk > 0)
            {

                // Use blocked code
                for (i = ki; i >= 0; i -= nb)
                {
                    ib = Math.Min(nb, k - i);
                    // When the block reaches the last column there are no trailing columns to
                    // update, so the triangular factor is not needed.
                    if ((i + ib) < n)
                    {

                        // Form the triangular factor of the block reflector
                        // H = H(i) H(i+1) . . . H(i+ib-1)
                        ZLARFT('F', 'C', m - i, ib, a.From(i, i), tau.From(i), work.AsArray2DFrom(0, ldwork));

                        // Apply H to A(i:m,i+ib:n) from the left
                        ZLARFB(MatrixOperationSide.Left, TransposeOperation.None, 'F', 'C', m - i, n - i - ib, ib, a.From(i, i), work.AsArray2DFrom(0, ldwork), a.From(i, i + ib), work.AsArray2DFrom(ib, ldwork));
                    }

                    // Apply H to rows i:m of current block
                    AB(m - i, ib, ib, a.From(i, i), tau.From(i), work, out iinfo_);

                    // Set rows 1:i-1 of current block to zero
                    for (j = i; j <= i + ib - 1; j++)
                    {
                        // The first i rows of the block's columns belong to Q's identity part
                        // above the diagonal block and must be zero.
                        ArrayKernels.O<DoubleComplex>(i, DoubleComplex.Zero, a.Column(j));
                    }
                }
            }

            // work[0] reports the workspace actually needed for the path taken, not the optimal
            // size.
            work[0] = new DoubleComplex(iws);
            return;
        }

        /// <summary>
        /// Generates the <em>n</em>-by-<em>n</em> unitary matrix <em>q</em> defined as the product of
        /// <c>ihi</c>-<c>ilo</c> elementary reflectors returned by the reduction to upper Hessenberg form.
        /// </summary>
        /// <param name="n">The order of the matrix <em>q</em>.</param>
        /// <param name="ilo">The lower index of the reduced part (1-based).</param>
        /// <param name="ihi">The upper index of the reduced part (1-based).</param>
        /// <param name="a">On entry, the elementary reflectors returned by the reduction.
        /// On exit, the matrix <em>q</em>.</param>
        /// <param name="tau">The scalars that define the elementary reflectors.</param>
        /// <param name="work">Workspace array.</param>
        /// <param name="workLength">Length of workspace.</param>
        /// <param name="info">Operation info.</param>
        public static void CB(int n, int ilo, int ihi,
          Array2D<DoubleComplex> a, Array1D<DoubleComplex> tau,
          Array1D<DoubleComplex> work, int workLength, out int info)
        {
            info = 0;
            bool lquery = false;
            int j = 0;
            int nh = 0;
            int nb = 0;
            int lwkopt = 0;
            int iinfo = 0;
            int lda = a.LeadingDimension;
            Array1D<DoubleComplex> column;

            info = 0;
            // nh is the number of reflectors and also the order of the block of Q that is not the
            // identity.
            nh = ihi - ilo;
            lquery = workLength == -1;
            if (n < 0)
            {
                info = -1;
            }
            else if ((ilo < 1) | (ilo > Math.Max(1, n)))
            {
                info = -2;
            }
            else if ((ihi < Math.Min(ilo, n)) | (ihi > n))
            {
                info = -3;
            }
            else if (lda < Math.Max(1, n))
            {
                info = -5;
            }
            else if ((workLength < Math.Max(1, nh)) & !lquery)
            {
                info = -8;
            }

            if (info == 0)
            {
                // The optimal workspace comes from the block size of the inner QR-based generation
                // on an nh-by-nh problem.
                nb = Ilaenv(1, "ZUNGQR", " ", nh, nh, nh, -1);
                lwkopt = Math.Max(1, nh) * nb;
                work[0] = new DoubleComplex(lwkopt);
            }

            if (info != 0)
            {
                LinearAlgebra.XERBLA("ZUNGHR", -info);
                return;
            }
            else if (lquery)
            {
                return;
            }

            // Quick return if possible
            if (n == 0)
            {
                work[0] = new DoubleComplex(1.0);
                return;
            }

            // Shift the vectors which define the elementary reflectors one
            // column to the right, and set the first ilo and the last n-ihi
            // rows and columns to those of the unit matrix.
            for (j = ihi - 1; j >= ilo; j--)
            {
                column = a.Column(j);
                // Rows above j of the shifted column are cleared so that the column matches the
                // identity outside the reduced block.
                ArrayKernels.O<DoubleComplex>(j, DoubleComplex.Zero, column);
                // The reflector stored below the subdiagonal of column j-1 becomes the part below
                // the diagonal of column j.
                ArrayKernels.O<DoubleComplex>(ihi - j - 1, a.ColumnFrom(j + 1, j - 1), column.From(j + 1));
                ArrayKernels.O<DoubleComplex>(n - ihi, DoubleComplex.Zero, column.From(ihi));
            }

            // The leading ilo columns become unit columns, because Q acts as the identity there.
            for (j = 0; j <= ilo - 1; j++)
            {
                column = a.Column(j);
                ArrayKernels.O<DoubleComplex>(n, DoubleComplex.Zero, column);
                a[j, j] = DoubleComplex.One;
            }

            // Columns from ihi on become unit columns for the same reason.
            for (j = ihi; j <= n - 1; j++)
            {
                column = a.Column(j);
                ArrayKernels.O<DoubleComplex>(n, DoubleComplex.Zero, column);
                a[j, j] = DoubleComplex.One;
            }

            // Generate Q(ilo+1:ihi,ilo+1:ihi)
            if (nh > 0)
            {
                // The tau offset is one less than the matrix offset, because reflector i was
                // stored one column to the left of where it now sits.
                BB(nh, nh, nh, a.From(ilo, ilo), tau.From(ilo - 1), work, workLength, out iinfo);
            }

            // The optimal size is reported even when the inner call used a reduced block size.
            work[0] = new DoubleComplex(lwkopt);
        }

        /// <summary>
        /// Generates an <em>m</em>-by-<em>n</em> matrix <em>q</em> with orthonormal rows, defined as the
        /// first <em>m</em> rows of a product of <em>k</em> elementary reflectors returned by LQ factorization
        /// (unblocked version).
        /// </summary>
        /// <param name="m">The number of rows of <em>q</em>.</param>
        /// <param name="n">The number of columns of <em>q</em>.</param>
        /// <param name="k">The number of elementary reflectors.</param>
        /// <param name="a">On entry, the elementary reflectors returned by LQ factorization.
        /// On exit, the matrix <em>q</em>.</param>
        /// <param name="tau">The scalars that define the elementary reflectors.</param>
        /// <param name="work">Workspace array.</param>
        /// <param name="info">Operation info.</param>
        public static void BB(int m, int n, int k,
            Array2D<DoubleComplex> a, Array1D<DoubleComplex> tau,
            Array1D<DoubleComplex> work, out int info)
        {
            info = 0;
            int i = 0;
            int j = 0;
            int lda = a.LeadingDimension;
            ArraySlice<DoubleComplex> row;

            info = 0;
            if (m < 0)
            {
                info = -1;
            }
            else if (n < m)
            {
                info = -2;
            }
            else if (k < 0 | k > m)
            {
                info = -3;
            }
            else if (lda < Math.Max(1, m))
            {
                info = -5;
            }

            if (info != 0)
            {
                LinearAlgebra.XERBLA("ZUNGL2", -info);
                return;
            }

            // Quick return if possible
            if (m <= 0)
            {
                return;
            }

            // Rows k and beyond do not come from reflectors, so they start as rows of the unit
            // matrix before the reflectors are applied.
            if (k < m)
            {

                // Initialise rows k+1:m to rows of the unit matrix
                for (j = 0; j <= n - 1; j++)
                {
                    ArrayKernels.O<DoubleComplex>(m - k, DoubleComplex.Zero, a.Column(j).From(k));
                    if ((j >= k) & (j < m))
                    {
                        a[j, j] = DoubleComplex.One;
                    }
                }
            }

            // Reflectors are applied last-to-first, so each row i is built on top of the rows
            // below it that have already been formed.
            for (i = k - 1; i >= 0; i--)
            {
                row = a.Row(i);

                // Apply H(i)' to A(i:m,i:n) from the right
                if (i + 1 < n)
                {
                    // The row holds the reflector vector, which is conjugated in place because the
                    // LQ reflector is applied as H(i)'; it is conjugated back afterwards.
                    ZLACGV(n - i - 1, a.RowFrom(i, i + 1));
                    if (i + 1 < m)
                    {
                        // The implicit unit leading element of the vector is stored before the
                        // reflector is applied; the diagonal is overwritten below anyway.
                        a[i, i] = DoubleComplex.One;
                        ZLARF(MatrixOperationSide.Right, m - i - 1, n - i, a.RowFrom(i, i), DoubleComplex.Conjugate(tau[i]), a.From(i + 1, i), work);
                    }

                    // Scaling by -tau turns the stored vector into the trailing part of row i of
                    // Q.
                    LinearAlgebra.MultiplyInPlace(n - i - 1, -tau[i], a.RowFrom(i, i + 1));
                    ZLACGV(n - i - 1, a.RowFrom(i, i + 1));
                }

                // The diagonal of row i of H(i)' is 1 - conj(tau).
                a[i, i] = DoubleComplexOperations.Subtract(DoubleComplex.One, DoubleComplex.Conjugate(tau[i]));

                // Set A(i,1:i-1) to zero
                ArrayKernels.O<DoubleComplex>(i, DoubleComplex.Zero, row);
            }
        }

        /// <summary>
        /// Generates an <em>m</em>-by-<em>n</em> matrix <em>q</em> with orthonormal rows, defined as the
        /// first <em>m</em> rows of a product of <em>k</em> elementary reflectors returned by LQ factorization.
        /// </summary>
        /// <param name="m">The number of rows of <em>q</em>.</param>
        /// <param name="n">The number of columns of <em>q</em>.</param>
        /// <param name="k">The number of elementary reflectors.</param>
        /// <param name="a">On entry, the elementary reflectors returned by LQ factorization.
        /// On exit, the matrix <em>q</em>.</param>
        /// <param name="tau">The scalars that define the elementary reflectors.</param>
        /// <param name="work">Workspace array.</param>
        /// <param name="workLength">Length of workspace.</param>
        /// <param name="info">Operation info.</param>
        public static void DB(int m, int n, int k,
            Array2D<DoubleComplex> a, Array1D<DoubleComplex> tau,
            Array1D<DoubleComplex> work, int workLength, out int info)
        {
            info = 0;
            bool lquery = false;
            int i = 0;
            int j = 0;
            int nb = 0;
            int nbmin = 0;
            int nx = 0;
            int ib = 0;
            int lwkopt = 0;
            int ki = 0;
            int kk = 0;
            int iws = 0;
            int ldwork = 0;
            int iinfo_ = 0;
            int lda = a.LeadingDimension;

            info = 0;
            // As in the column version, the optimal workspace is m rows times the block size and
            // is published before validation.
            nb = Ilaenv(1, "ZUNGLQ", " ", m, n, k, -1);
            lwkopt = Math.Max(1, m) * nb;
            work[0] = new DoubleComplex(lwkopt);
            lquery = workLength == -1;
            if (m < 0)
            {
                info = -1;
            }
            else if (n < m)
            {
                info = -2;
            }
            else if (k < 0 | k > m)
            {
                info = -3;
            }
            else if (lda < Math.Max(1, m))
            {
                info = -5;
            }
            else if ((workLength < Math.Max(1, m)) & !lquery)
            {
                info = -8;
            }

            if (info != 0)
            {
                LinearAlgebra.XERBLA("ZUNGLQ", -info);
                return;
            }
            else if (lquery)
            {
                return;
            }

            // Quick return if possible
            if (m <= 0)
            {
                work[0] = new DoubleComplex(1.0);
                return;
            }

            nbmin = 2;
            nx = 0;
            // The unblocked path needs m elements; the blocked path needs m*nb.
            iws = m;
            if ((nb > 1) & (nb < k))
            {

                // Determine when to cross over from blocked to unblocked code.
                nx = Math.Max(0, Ilaenv(3, "ZUNGLQ", " ", m, n, k, -1));
                if (nx < k)
                {

                    // Determine if workspace is large enough for blocked code.
                    ldwork = m;
                    iws = ldwork * nb;
                    if (workLength < iws)
                    {
                        // Not enough workspace to use optimal NB: reduce NB and determine the
                        // minimum value of NB.
                        nb = workLength / ldwork;
                        nbmin = Math.Max(2, Ilaenv(2, "ZUNGLQ", " ", m, n, k, -1));
                    }
                }
            }

            if ((nb >= nbmin) & (nb < k) & (nx < k))
            {

                // The first kk rows are handled by the blocked method,
                // the last block by the unblocked one.
                ki = ((k - nx - 1) / nb) * nb;
                kk = Math.Min(k, ki + nb);

                // Set A(kk+1:m,1:kk) to zero
                for (j = 0; j <= kk - 1; j++)
                {
                    // The lower-left part is cleared because the unblocked call builds rows from
                    // kk on only in columns from kk on.
                    ArrayKernels.O<DoubleComplex>(m - kk, DoubleComplex.Zero, a.Column(j).From(kk));
                }
            }
            else
            {
                kk = 0;
            }

            if (kk < m)
            {

                // Use unblocked code for the last or only block.
                BB(m - kk, n - kk, k - kk, a.From(kk, kk), tau.From(kk), work, out iinfo_);
            }

            if (kk > 0)
            {

                // Use blocked code
                for (i = ki; i >= 0; i -= nb)
                {
                    ib = Math.Min(nb, k - i);
                    if ((i + ib) < m)
                    {

                        // Form the triangular factor of the block reflector H = H(i) H(i+1) . . . H(i+ib-1)
                        ZLARFT('F', 'R', n - i, ib, a.From(i, i), tau.From(i), work.AsArray2DFrom(0, ldwork));

                        // Apply H' to A(i+ib:m,i:n) from the right
                        ZLARFB(MatrixOperationSide.Right, TransposeOperation.ConjugateTranspose, 'F', 'R', m - i - ib, n - i, ib, a.From(i, i), work.AsArray2DFrom(0, ldwork), a.From(i + ib, i), work.AsArray2DFrom(ib, ldwork));
                    }

                    // Apply H' to columns i:n of current block
                    BB(ib, n - i, ib, a.From(i, i), tau.From(i), work, out iinfo_);

                    // Set columns 1:i-1 of current block to zero
                    for (j = 0; j <= i - 1; j++)
                    {
                        // The columns to the left of the block within rows i..i+ib-1 are zero in
                        // Q.
                        ArrayKernels.O<DoubleComplex>(ib, DoubleComplex.Zero, a.Column(j).From(i));
                    }
                }
            }

            work[0] = new DoubleComplex(iws);
            return;
        }

        /// <summary>
        /// Generates one of the unitary matrices <em>q</em> or <em>p</em>' determined by the
        /// reduction of a matrix to bidiagonal form.
        /// </summary>
        /// <param name="uplo">If <c>uplo</c> = 'Q', <em>q</em> is generated.
        /// If <c>uplo</c> = 'P', <em>p</em>' is generated.</param>
        /// <param name="m">The number of rows of the result matrix.</param>
        /// <param name="n">The number of columns of the result matrix.</param>
        /// <param name="k">The number of columns (for 'Q') or rows (for 'P') of the original
        /// matrix that was reduced.</param>
        /// <param name="a">On entry, the elementary reflectors returned by the reduction.
        /// On exit, the result matrix.</param>
        /// <param name="tau">The scalars that define the elementary reflectors.</param>
        /// <param name="work">The array used to carry out computations.
        /// On exit, contains the optimal workspace length.</param>
        /// <param name="workLength">The length of the array <c>work</c>.</param>
        /// <param name="info">Operation info.</param>
        public static void V(
          char uplo, int m, int n, int k,
          Array2D<DoubleComplex> a, Array1D<DoubleComplex> tau,
          Array1D<DoubleComplex> work, int workLength, out int info)
        {
            info = 0;
            bool lquery = false;
            bool wantq = false;
            int j = 0;
            int lwkopt = 0;
            int iinfo_ = 0;
            int mn = Math.Min(m, n);
            int lda = a.LeadingDimension;

            info = 0;
            wantq = uplo == 'Q';
            lquery = workLength == -1;

            // Only 'Q' and 'P' are accepted; any other character is reported as argument 1.
            if (!wantq && uplo != 'P')
            {
                info = -1;
            }
            else if (m < 0)
            {
                info = -2;
            }
            else if ((n < 0) | (wantq && (n > m || n < Math.Min(m, k))) | (!wantq && (m > n || m < Math.Min(n, k))))
            {
                info = -3;
            }
            else if (k < 0)
            {
                info = -4;
            }
            else if (lda < Math.Max(1, m))
            {
                info = -6;
            }
            else if (workLength < Math.Max(1, mn) & !lquery)
            {
                info = -9;
            }

            if (info == 0)
            {
                // The workspace queries of the inner calls must match the shape that the real call
                // will use, including the shifted (m-1) or (n-1) case.
                work[0] = new DoubleComplex(1.0);
                if (wantq)
                {
                    if (m >= k)
                    {
                        BB(m, n, k, a, tau, work, -1, out iinfo_);
                    }
                    else
                    {
                        if (m > 1)
                        {
                            BB(m - 1, m - 1, m - 1, a.From(1, 1), tau, work, -1, out iinfo_);
                        }
                    }
                }
                else
                {
                    if (k < n)
                    {
                        DB(m, n, k, a, tau, work, -1, out iinfo_);
                    }
                    else
                    {
                        if (n > 1)
                        {
                            DB(n - 1, n - 1, n - 1, a.From(1, 1), tau, work, -1, out iinfo_);
                        }
                    }
                }

                // The inner query writes its optimum into work[0], which is read back here and
                // raised to at least min(m,n).
                lwkopt = (int)work[0].Re;
                lwkopt = Math.Max(lwkopt, mn);
            }

            if (info != 0)
            {
                LinearAlgebra.XERBLA("ZUNGBR", -info);
                return;
            }
            else if (lquery)
            {
                work[0] = new DoubleComplex(lwkopt);
                return;
            }

            // Quick return if possible
            if (m == 0 | n == 0)
            {
                work[0] = new DoubleComplex(1.0);
                return;
            }

            if (wantq)
            {
                // Form Q, determined by the reduction of an m-by-k matrix.
                if (m >= k)
                {

                    // If m >= k, Q is formed from all k reflectors.
                    BB(m, n, k, a, tau, work, workLength, out iinfo_);
                }
                else
                {

                    // If m < k, shift the vectors which define the reflectors
                    // one column to the right.
                    for (j = m - 1; j >= 1; j--)
                    {
                        // Row 0 of each shifted column must be zero, because Q has the unit matrix
                        // in its first row and column.
                        a[0, j] = DoubleComplex.Zero;
                        ArrayKernels.O<DoubleComplex>(m - j - 1, a.ColumnFrom(j + 1, j - 1), a.Column(j).From(j + 1));
                    }

                    // Set the first row and column of Q to those of the unit matrix.
                    a[0, 0] = DoubleComplex.One;
                    for (var i = 1; i < m; i++)
                    {
                        a[i, 0] = DoubleComplex.Zero;
                    }
                    if (m > 1)
                    {
                        // tau is passed unshifted, because reflector j now starts at column j+1 of
                        // the submatrix that begins at (1,1).
                        BB(m - 1, m - 1, m - 1, a.From(1, 1), tau, work, workLength, out iinfo_);
                    }
                }
            }
            else
            {
                // Form P', determined by the reduction of a k-by-n matrix.
                if (k < n)
                {
                    // If k < n, P' is formed from all k reflectors.
                    DB(m, n, k, a, tau, work, workLength, out iinfo_);
                }
                else
                {

                    // If k >= n, shift the vectors which define the reflectors
                    // one row downward and set the first row and column of P'
                    // to those of the unit matrix.
                    a[0, 0] = DoubleComplex.One;
                    for (var i = 1; i < n; i++)
                    {
                        a[i, 0] = DoubleComplex.Zero;
                    }

                    for (j = 1; j < n; j++)
                    {
                        // Only rows 1 to j-1 are shifted; the value on the diagonal of column j is
                        // not part of a reflector in this layout.
                        for (var i = j - 1; i >= 1; i--)
                        {
                            a[i, j] = a[i - 1, j];
                        }

                        a[0, j] = DoubleComplex.Zero;
                    }

                    if (n > 1)
                    {
                        DB(n - 1, n - 1, n - 1, a.From(1, 1), tau, work, workLength, out iinfo_);
                    }
                }
            }

            work[0] = new DoubleComplex(lwkopt);
            return;
        }

        /// <summary>
        /// Overwrites the general complex <em>m</em>-by-<em>n</em> matrix <em>c</em>
        /// with
        /// <c>side</c> = Left     <c>side</c> = Right
        /// <c>trans</c> = None:                <em>q c        c q</em>
        /// <c>trans</c> = ConjugateTranspose:  <em>q**h c     c q**h</em>
        /// where <em>q</em> is a complex unitary matrix defined as the product of k
        /// elementary reflectors
        /// <em>q</em> = <em>h</em>(<c>k</c>)**h*..*<em>h</em>(2)**h*<em>h</em>(1)**h
        /// as returned by LQ factorization. <em>q</em> is of order <em>m</em> if <c>side</c> = Left and of
        /// order <c>n</c> if <c>side</c> = Right. Unblocked version.
        /// </summary>
        /// <param name="side">Operation side.</param>
        /// <param name="trans">If <c>trans</c> = None, apply <em>Q</em>. If <c>trans</c> = ConjugateTranspose, apply <em>Q</em>&#x2217;.</param>
        /// <param name="m">The number of rows of <em>c</em>.</param>
        /// <param name="n">The number of columns of <em>c</em>.</param>
        /// <param name="k">The number of elementary reflectors whose product defines the matrix <em>q</em>.</param>
        /// <param name="a">Factor data.</param>
        /// <param name="tau">The scalars <em>tau</em>(<c>i</c>) returned by LQ factorization.</param>
        /// <param name="c">On entry, the <em>m</em>-by-<em>n</em> matrix C.
        /// On exit, <c>c</c> is overwritten by <c>q c</c> or <c>q c</c>&#x2217; or <c>c q</c>&#x2217; or <c>c q</c>.</param>
        /// <param name="work">The array used to carry out computations.</param>
        /// <param name="info">Operation info.</param>
        public static void Z(MatrixOperationSide side, TransposeOperation trans,
            int m, int n, int k, Array2D<DoubleComplex> a, Array1D<DoubleComplex> tau,
            Array2D<DoubleComplex> c, Array1D<DoubleComplex> work, out int info)
        {
            info = 0;
            bool left = false;
            bool notran = false;
            int i = 0;
            int i1 = 0;
            int i2 = 0;
            int i3 = 0;
            int ic = 0;
            int jc = 0;
            int mi = 0;
            int ni = 0;
            int nq = 0;
            DoubleComplex aii = DoubleComplex.Zero;
            DoubleComplex taui = DoubleComplex.Zero;
            int lda = a.LeadingDimension;
            int ldc = c.LeadingDimension;

            info = 0;
            left = side == MatrixOperationSide.Left;
            notran = trans == TransposeOperation.None;

            // NQ is the order of Q
            if (left)
            {
                nq = m;
            }
            else
            {
                nq = n;
            }

            if (side != MatrixOperationSide.Left && side != MatrixOperationSide.Right)
            {
                info = -1;
            }
            else if (!notran && trans != TransposeOperation.ConjugateTranspose)
            {
                info = -2;
            }
            else if (m < 0)
            {
                info = -3;
            }
            else if (n < 0)
            {
                info = -4;
            }
            else if (k < 0 | k > nq)
            {
                info = -5;
            }
            else if (lda < Math.Max(1, k))
            {
                info = -7;
            }
            else if (ldc < Math.Max(1, m))
            {
                info = -10;
            }

            if (info != 0)
            {
                LinearAlgebra.XERBLA("ZUNML2", -info);
                return;
            }

            // Quick return if possible
            if ((m == 0) | (n == 0) | (k == 0))
            {
                return;
            }

            // For a product of LQ reflectors, Q c without transposition and c Q' with it both
            // apply the reflectors in increasing order; the other two cases go backward.
            if ((left && notran) | (!left && !notran))
            {
                i1 = 0;
                i2 = k - 1;
                i3 = 1;
            }
            else
            {
                i1 = k - 1;
                i2 = 0;
                i3 = -1;
            }

            if (left)
            {
                ni = n;
                jc = 0;
            }
            else
            {
                mi = m;
                ic = 0;
            }

            for (i = i1; i3 > 0 ? i <= i2 : i >= i2; i += i3)
            {

                if (left)
                {
                    // H(i) or H(i)' is applied to C(i:m,1:n)
                    mi = m - i;
                    ic = i;
                }
                else
                {
                    // H(i) or H(i)' is applied to C(1:m,i:n)
                    ni = n - i;
                    jc = i;
                }

                // Apply H(i) or H(i)'
                if (notran)
                {
                    // LQ stores conj(H(i)), so applying Q without transposition uses conj(tau).
                    taui = DoubleComplex.Conjugate(tau[i]);
                }
                else
                {
                    taui = tau[i];
                }

                if (i + 1 < nq)
                {
                    // The row-wise reflector vector is conjugated in place for the update and
                    // restored afterwards, so a is unchanged on return.
                    ZLACGV(nq - i - 1, a.RowFrom(i, i + 1));
                }

                // The diagonal entry is saved and restored because the reflector's implicit
                // leading 1 is written there temporarily.
                aii = a[i, i];
                a[i, i] = DoubleComplex.One;
                ZLARF(side, mi, ni, a.RowFrom(i, i), taui, c.From(ic, jc), work);
                a[i, i] = aii;

                if (i + 1 < nq)
                {
                    ZLACGV(nq - i - 1, a.RowFrom(i, i + 1));
                }
            }
            return;
        }

        /// <summary>
        /// Overwrites the general complex <em>m</em>-by-<em>n</em> matrix <em>c</em>
        /// with
        /// <c>side</c> = Left     <c>side</c> = Right
        /// <c>trans</c> = None:                <em>q c        c q</em>
        /// <c>trans</c> = ConjugateTranspose:  <em>q**h c     c q**h</em>
        /// where <em>q</em> is a complex unitary matrix defined as the product of k
        /// elementary reflectors
        /// <em>q</em> = <em>h</em>(<c>k</c>)**h*..*<em>h</em>(2)**h*<em>h</em>(1)**h
        /// as returned by LQ factorization. <em>q</em> is of order <em>m</em> if <c>side</c> = Left and of
        /// order <c>n</c> if <c>side</c> = Right.
        /// </summary>
        /// <param name="side">Operation side.</param>
        /// <param name="trans">If <c>trans</c> = None, apply <em>Q</em>. If <c>trans</c> = ConjugateTranspose, apply <em>Q</em>&#x2217;.</param>
        /// <param name="m">The number of rows of <em>c</em>.</param>
        /// <param name="n">The number of columns of <em>c</em>.</param>
        /// <param name="k">The number of elementary reflectors whose product defines the matrix <em>q</em>.</param>
        /// <param name="a">Factor data.</param>
        /// <param name="tau">The scalars <em>tau</em>(<c>i</c>) returned by LQ factorization.</param>
        /// <param name="c">On entry, the <em>m</em>-by-<em>n</em> matrix C.
        /// On exit, <c>c</c> is overwritten by <c>q c</c> or <c>q c</c>&#x2217; or <c>c q</c>&#x2217; or <c>c q</c>.</param>
        /// <param name="work">The array used to carry out computations.
        /// On exit, contains the optimal workspace length.</param>
        /// <param name="workLength">The length of the array <c>work</c>.</param>
        /// <param name="info">Operation info.</param>
        public static void V(MatrixOperationSide side, TransposeOperation trans,
          int m, int n, int k, Array2D<DoubleComplex> a, Array1D<DoubleComplex> tau,
          Array2D<DoubleComplex> c, Array1D<DoubleComplex> work, int workLength, out int info)
        {
            info = 0;
            bool left = false;
            bool notran = false;
            bool lquery = false;
            TransposeOperation transt = TransposeOperation.None;
            int i = 0;
            int i1 = 0;
            int i2 = 0;
            int i3 = 0;
            int ib = 0;
            int nbmin = 0;
            int ic = 0;
            int jc = 0;
            int mi = 0;
            int ni = 0;
            int nq = 0;
            int nw = 0;
            int ldwork = 0;
            int nb = 0;
            int lwkopt = 0;
            int iws = 0;
            int iinfo = 0;
            // T holds at most 64 reflectors; the extra row gives a leading dimension of 65, so nb
            // is capped at 64 below.
            Array2D<DoubleComplex> t_ = new Array2D<DoubleComplex>(65, 64);
            int lda = a.LeadingDimension;
            int ldc = c.LeadingDimension;

            info = 0;
            left = side == MatrixOperationSide.Left;
            notran = trans == TransposeOperation.None;
            lquery = workLength == -1;

            // NQ is the order of Q and NW is the minimum dimension of WORK
            if (left)
            {
                nq = m;
                nw = n;
            }
            else
            {
                nq = n;
                nw = m;
            }

            if (side != MatrixOperationSide.Left && side != MatrixOperationSide.Right)
            {
                info = -1;
            }
            else if (!notran && trans != TransposeOperation.ConjugateTranspose)
            {
                info = -2;
            }
            else if (m < 0)
            {
                info = -3;
            }
            else if (n < 0)
            {
                info = -4;
            }
            else if (k < 0 | k > nq)
            {
                info = -5;
            }
            else if ((lda < Math.Max(1, k)))
            {
                info = -7;
            }
            else if (ldc < Math.Max(1, m))
            {
                info = -10;
            }
            else if ((workLength < Math.Max(1, nw)) && !lquery)
            {
                info = -12;
            }

            if (info == 0)
            {
                // Determine the block size. nb may be at most NBMAX, where
                // NBMAX is used to define the local array T.
                nb = Math.Min(64, Ilaenv(1, "ZUNMLQ", string.Concat(ManagedLapack.ToLapackChar(side).ToString(), ManagedLapack.ToLapackChar(trans).ToString()), m, n, k, -1));
                lwkopt = Math.Max(1, nw) * nb;
                work[0] = new DoubleComplex(lwkopt);
            }

            if (info != 0)
            {
                LinearAlgebra.XERBLA("ZUNMLQ", -info);
                return;
            }
            else if (lquery)
            {
                return;
            }

            // Quick return if possible
            if ((m == 0) | (n == 0) | (k == 0))
            {
                work[0] = new DoubleComplex(1.0);
                return;
            }

            nbmin = 2;
            ldwork = nw;
            if ((nb > 1) && (nb < k))
            {
                iws = nw * nb;
                if (workLength < iws)
                {
                    // Falling back to fewer reflectors per block when work is short; if nb drops
                    // below nbmin the unblocked routine runs instead.
                    nb = workLength / ldwork;
                    nbmin = Math.Max(2, Ilaenv(2, "ZUNMLQ", string.Concat(ManagedLapack.ToLapackChar(side).ToString(), ManagedLapack.ToLapackChar(trans).ToString()), m, n, k, -1));
                }
            }

            if ((nb < nbmin) || (nb >= k))
            {

                // Use unblocked code
                Z(side, trans, m, n, k, a, tau, c, work, out iinfo);
            }
            else
            {

                // Use blocked code
                if ((left && notran) || (!left && !notran))
                {
                    i1 = 0;
                    i2 = k - 1;
                    i3 = nb;
                }
                else
                {
                    // Backward passes start at the last block's start, a multiple of nb; for
                    // example k 70, nb 32 gives 64.
                    i1 = ((k - 1) / nb) * nb;
                    i2 = 0;
                    i3 = -nb;
                }

                if (left)
                {
                    ni = n;
                    jc = 0;
                }
                else
                {
                    mi = m;
                    ic = 0;
                }

                if (notran)
                {
                    transt = TransposeOperation.ConjugateTranspose;
                }
                else
                {
                    transt = TransposeOperation.None;
                }

                for (i = i1; i3 > 0 ? i <= i2 : i >= i2; i += i3)
                {
                    ib = Math.Min(nb, k - i);

                    // Form the triangular factor of the block reflector H = H(i) H(i+1) ... H(i+ib-1)
                    ZLARFT('F', 'R', nq - i, ib, a.From(i, i), tau.From(i), t_);

                    if (left)
                    {
                        // H or H' is applied to C(i:m,1:n)
                        mi = m - i;
                        ic = i;
                    }
                    else
                    {
                        // H or H' is applied to C(1:m,i:n)
                        ni = n - i;
                        jc = i;
                    }

                    // Apply H or H'
                    ZLARFB(side, transt, 'F', 'R', mi, ni, ib, a.From(i, i), t_, c.From(ic, jc), work.AsArray2DFrom(0, ldwork));
                }
            }

            // The optimal workspace size is reported even if a smaller block size was used.
            work[0] = new DoubleComplex(lwkopt);
        }
    }
}
