/*
 * Managed complex-valued LAPACK-style routines for four tasks: eigenpairs of a real symmetric
 * tridiagonal matrix with complex eigenvector storage, unblocked and blocked inversion of
 * triangular matrices, reordering of a complex Schur form by adjacent plane rotations, and
 * eigenvectors of an upper triangular matrix by shifted back substitution. Each routine checks its
 * arguments in a fixed order, stores the negated position of the first bad one in info, and passes
 * the positive position to XERBLA without doing further work. Ztrtri hands small sizes, and each
 * diagonal block it visits, to the unblocked triangular inverse overload defined here. All
 * matrices are updated in place through From, Column and Row views into the caller's arrays.
 */
using System;
using Extreme.Mathematics.LinearAlgebra.Implementation;
using OP = Extreme.Mathematics.Generic.DoubleComplexOperations;
using VEC = Extreme.Mathematics.DoubleComplex;

namespace Extreme
{
    /// <summary>
    /// Lapack-related functions implemented fully in managed code for complex
    /// floating-point vectors and matrices.
    /// </summary>
    internal partial class LapackRoutines
    {
        /// <summary>
        /// Computes all eigenvalues and, optionally, eigenvectors of a symmetric
        /// tridiagonal matrix using the divide and conquer method (ZSTEDC).</summary>
        public static void O(char compz,
            int n, Collections.Array1D<double> d, Collections.Array1D<double> e,
            Collections.Array2D<VEC> z,
            Collections.Array1D<VEC> work, int lwork,
            Collections.Array1D<double> rwork, int lrwork,
            Collections.Array1D<int> iwork, int liwork,
            out int info)
        {
            info = 0;
            bool lquery = false;
            int finish = 0;
            int i = 0;
            int icompz = 0;
            int ii = 0;
            int j = 0;
            int k = 0;
            int lgn = 0;
            int liwmin = 0;
            int ll = 0;
            int lrwmin = 0;
            int lwmin = 0;
            int m = 0;
            int smlsiz = 0;
            int start = 0;
            double eps = 0d;
            double orgnrm = 0d;
            double p = 0d;
            double tiny = 0d;
            int ldz = z.LeadingDimension;
            Collections.Array1D<VEC> column;
            bool test;

            // .. Test the input parameters ..
            info = 0;
            // A length of -1 for any of the three workspaces marks a size query: the arguments are
            // still checked and the minimum sizes are written to element 0 of each workspace, but
            // no computation runs.
            lquery = lwork == -1 || lrwork == -1 || liwork == -1;

            test = (compz == 'N');
            if (test) icompz = 0;
            else
            {
                test = (compz == 'V');
                if (test) icompz = 1;
                else
                {
                    test = (compz == 'I');
                    if (test) icompz = 2;
                    else icompz = -1;
                }
            }
            // Checks run in order, so info names only the first failing argument: -1 for compz, -2
            // for n, -6 for the leading dimension of z.
            test = icompz >= 0;
            if (!test) info = -1;
            else
            {
                test = (n >= 0);
                if (!test) info = -2;
                else
                {
                    // The leading dimension must be at least 1 in every case, and at least n only
                    // when eigenvectors are requested, because z is not touched for 'N'.
                    test = ldz >= 1 && (icompz <= 0 || ldz >= Math.Max(1, n));
                    if (!test) info = -6;
                }
            }
            test = (info == 0);
            if (test)
            {
                // .. Determine the number of entries for WORK, RWORK and IWORK
                // and check if they are large enough.
                smlsiz = LapackRoutines.Ilaenv(9, "ZSTEDC", " ", 0, 0, 0, 0);
                // With n of 0 or 1, or with eigenvalues only, one element of each workspace is
                // enough.
                test = n > 1 && icompz != 0;
                if (!test)
                {
                    lwmin = 1;
                    liwmin = 1;
                    lrwmin = 1;
                }
                else
                {
                    // Blocks no larger than smlsiz go to the QL/QR path, which needs only 2*(n-1)
                    // reals.
                    test = n > smlsiz;
                    if (!test)
                    {
                        lwmin = 1;
                        liwmin = 1;
                        lrwmin = 2 * (n - 1);
                    }
                    else
                    {
                        test = icompz == 1;
                        if (test)
                        {
                            // lgn is the ceiling of log2(n); the two checks correct a floor or a
                            // rounding shortfall. For n = 100, log2 gives 6.64, so lgn starts at
                            // 6; 2^6 = 64 < 100 raises it to 7.
                            lgn = (int)(Math.Log((double)n) / Math.Log(2d));
                            if ((int)Extreme.Mathematics.Elementary.Pow(2d, lgn) < n) lgn++;
                            if ((int)Extreme.Mathematics.Elementary.Pow(2d, lgn) < n) lgn++;
                            lwmin = n * n;
                            // For compz 'V' with n = 100 and lgn = 7: lwmin = 10000, lrwmin = 300
                            // + 1400 + 40000 + 1 = 41701, and liwmin = 600 + 3500 + 6 = 4106.
                            lrwmin = 3 * n + 2 * n * lgn + 4 * ((int)(Extreme.Mathematics.Elementary.Pow(n, 2))) + 1;
                            liwmin = 6 * n + 5 * n * lgn + 6;
                        }
                        else
                        {
                            test = icompz == 2;
                            if (test)
                            {
                                lwmin = 1;
                                // For compz 'I' with n = 100: lrwmin = 400 + 20000 + 1 = 20401 and
                                // liwmin = 503, with no complex workspace needed.
                                lrwmin = 4 * n + 2 * ((int)(Extreme.Mathematics.Elementary.Pow(n, 2))) + 1;
                                liwmin = 5 * n + 3;
                            }
                        }
                    }
                }
                // The requirements are stored before the length checks, so a size query and a call
                // that fails for a short workspace both report the needed sizes.
                work[0] = new VEC((double)lwmin);
                rwork[0] = lrwmin;
                iwork[0] = liwmin;
                test = lwork >= lwmin || lquery;
                if (!test) info = -8;
                else
                {
                    test = (lrwork >= lrwmin || lquery);
                    if (!test) info = -10;
                    else
                    {
                        test = (liwork >= liwmin || lquery);
                        if (!test) info = -12;
                    }
                }
            }
            test = (info == 0);
            if (!test)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("ZSTEDC", -info);
                return;
            }
            // A size query returns here, after validation and with the sizes already stored.
            if (lquery) return;

            // .. Quick return if possible ..
            if (n == 0) return;
            if (n == 1)
            {
                // A 1-by-1 matrix is already diagonal: its eigenvalue is d[0] and its eigenvector
                // is the unit vector.
                if (icompz != 0) z[0, 0] = new VEC(1d);
                return;
            }

            if (icompz == 0)
            {
                // .. No eigenvectors.
                LapackRoutines.DSTERF(n, d, e, out info);
            }
            else if (n <= smlsiz)
            {
                // .. Small matrix: use the implicit QL or QR method.
                LapackRoutines.V(compz, n, d, e, z, rwork, out info);
            }
            else if (icompz == 2)
            {
                // .. Eigenvectors of the tridiagonal matrix itself.
                LapackRoutines.O(Extreme.Mathematics.MatrixTriangle.Both, n, n, 0d, 1d, rwork.AsArray2DFrom(0, n));
                // The first n*n reals of rwork hold the real eigenvector matrix in column-major
                // order, so DSTEDC is given only the remaining lrwork - n*n reals as its own
                // workspace.
                ll = n * n;
                // The real solver does all the work on the tridiagonal matrix; this branch only
                // widens its real eigenvectors to complex.
                LapackRoutines.DSTEDC('I', n, d, e, rwork.AsArray2DFrom(0, n), rwork.From(ll), lrwork - ll, iwork, liwork, out info);
                for (j = 0; j < n; j++)
                {
                    column = z.Column(j);
                    for (i = 0; i < n; i++)
                    {
                        // Column-major index: entry (i, j) of the real n-by-n result is at j*n +
                        // i. For n = 3, entry (1, 2) is rwork[7].
                        column[i] = new VEC(rwork[j * n + i]);
                    }
                }
            }
            else
            {
                // .. Eigenvectors of the original matrix: split into independent blocks.
                orgnrm = LapackRoutines.DLANST(Extreme.Mathematics.MatrixNorm.Maximum, n, d, e);
                // When the largest entry is zero, the matrix is zero and d already holds its
                // eigenvalues, so nothing is computed and z keeps its input.
                if (orgnrm != 0d)
                {
                    eps = LapackRoutines.DLAMCH('E');
                    bool failed = false;
                    start = 0;
                    // The tridiagonal matrix is split into independent blocks wherever an
                    // off-diagonal entry is negligible; each block is solved on its own and
                    // applied to the matching columns of z.
                    while (start < n)
                    {
                        // .. Find the end of the current block.
                        finish = start;
                        while (finish + 1 < n)
                        {
                            // An off-diagonal entry splits the matrix when it is no larger than
                            // eps times the geometric mean of the magnitudes of its two diagonal
                            // neighbours. Because the test is written as not greater than, a NaN
                            // entry also ends the block.
                            tiny = eps * Math.Sqrt(Math.Abs(d[finish])) * Math.Sqrt(Math.Abs(d[finish + 1]));
                            if (!(Math.Abs(e[finish]) > tiny)) break;
                            finish++;
                        }
                        // m is the size of the block covering rows start through finish. It keeps
                        // its last value after the loop, where the sort test reads it.
                        m = finish - start + 1;
                        if (m > smlsiz)
                        {
                            // .. Scale, solve by divide and conquer, and scale back.
                            orgnrm = LapackRoutines.DLANST(Extreme.Mathematics.MatrixNorm.Maximum, m, d.From(start), e.From(start));
                            LapackRoutines.O('G', 0, 0, orgnrm, 1d, m, 1, d.AsArray2DFrom(start, m), out info);
                            LapackRoutines.O('G', 0, 0, orgnrm, 1d, m - 1, 1, e.AsArray2DFrom(start, m - 1), out info);
                            LapackRoutines.O(n, m, d.From(start), e.From(start), z.From(0, start), work.AsArray2DFrom(0, n), n, rwork, iwork, out info);
                            if (info > 0)
                            {
                                // The block's failure code is mapped to a position in the full
                                // matrix. For n = 10, m = 5, start = 3 and a block info of 13: 13
                                // / 6 = 2, (2 + 3) * 11 = 55, 13 % 6 = 1, plus 3 gives 4, so info
                                // becomes 59.
                                info = (info / (m + 1) + start) * (n + 1) + info % (m + 1) + start;
                                failed = true;
                                break;
                            }
                            LapackRoutines.O('G', 0, 0, 1d, orgnrm, m, 1, d.AsArray2DFrom(start, m), out info);
                        }
                        else
                        {
                            // Small blocks are solved into the first m*m reals of rwork, with the
                            // rest of rwork passed after them.
                            LapackRoutines.V('I', m, d.From(start), e.From(start), rwork.AsArray2DFrom(0, m), rwork.From(m * m), out info);
                            LapackRoutines.O(n, m, z.From(0, start), rwork.AsArray2DFrom(0, m), work.AsArray2DFrom(0, n), rwork.From(m * m));
                            // The product is built in work, which has leading dimension n, and
                            // then copied over the n-by-m column block of z that begins at column
                            // start.
                            ManagedLapack.ZLACPY(Extreme.Mathematics.MatrixTriangle.Both, n, m, work.AsArray2DFrom(0, n), z.From(0, start));
                            if (info > 0)
                            {
                                // The failure code encodes the block bounds. For start = 0, finish
                                // = 3 and n = 10 it is 1 * 11 + 4 = 15.
                                info = (start + 1) * (n + 1) + finish + 1;
                                failed = true;
                                break;
                            }
                        }
                        // The next block begins right after the split point found above.
                        start = finish + 1;
                    }

                    // If one block spans the whole matrix (m equals n), no reordering is done
                    // here. After a split, the blocks' eigenvalues are merged by sorting.
                    if (!failed && m != n)
                    {
                        // .. Sort the eigenvalues into increasing order.
                        for (ii = 2; ii <= n; ii++)
                        {
                            // Selection sort: for each position i, the smallest remaining
                            // eigenvalue is found in d[i..n-1] and swapped into place.
                            i = ii - 2;
                            k = i;
                            p = d[i];
                            for (j = ii - 1; j < n; j++)
                            {
                                if (d[j] < p)
                                {
                                    k = j;
                                    p = d[j];
                                }
                            }
                            if (k != i)
                            {
                                d[k] = d[i];
                                d[i] = p;
                                // The eigenvector columns are swapped with their eigenvalues, so
                                // column i of z stays paired with d[i].
                                Extreme.Mathematics.CoreImplementations.LinearAlgebra.Swap(n, z.Column(i), z.Column(k));
                            }
                        }
                    }
                }
            }

            // .. Store the workspace requirements.
            work[0] = new VEC((double)lwmin);
            // The sizes are stored again at the end because the solvers above use work, rwork and
            // iwork as scratch and overwrite the values written during validation.
            rwork[0] = lrwmin;
            iwork[0] = liwmin;
        }

        /// <summary>
        /// Computes the inverse of a complex upper or lower triangular matrix
        /// using the unblocked algorithm (ZTRTI2).
        /// </summary>
        public static void O(Extreme.Mathematics.MatrixTriangle uplo, Extreme.Mathematics.MatrixDiagonal diag,
            int n, Collections.Array2D<VEC> a, out int info)
        {
            // Error codes give the failing argument's position: -1 for uplo, -2 for diag, -3 for
            // n, -5 for the leading dimension. On an error, the else-if chain skips all
            // computation.
            info = 0;
            Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, VEC> operations = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool nounit = false;
            bool upper = false;
            int j = 0;
            VEC ajj = VEC.Zero;

            // .. Test the input parameters.
            int lda = a.LeadingDimension;
            info = 0;
            upper = uplo == Extreme.Mathematics.MatrixTriangle.Upper;
            nounit = diag == Extreme.Mathematics.MatrixDiagonal.NonUnitDiagonal;
            bool test;
            test = upper || uplo == Extreme.Mathematics.MatrixTriangle.Lower;
            if (!test) info = -1;
            else
            {
                test = nounit || diag == Extreme.Mathematics.MatrixDiagonal.UnitDiagonal;
                if (!test) info = -2;
                else
                {
                    test = n >= 0;
                    if (!test) info = -3;
                    else
                    {
                        test = lda >= Math.Max(1, n);
                        if (!test) info = -5;
                    }
                }
            }
            test = info == 0;
            if (!test)
            {
                operations.XERBLA("ZTRTI2", -info);
            }
            else if (upper)
            {
                // .. Compute inverse of upper triangular matrix.
                for (j = 0; j < n; j++)
                {
                    if (nounit)
                    {
                        // Ztrtri screens zero diagonals before it calls this method.
                        a[j, j] = OP.Divide(VEC.One, a[j, j]);
                        // Column j of the inverse is -inv(A[j,j]) times the leading inverse
                        // applied to the old column, so the negated reciprocal is kept as the
                        // scale factor. A unit diagonal uses -1.
                        ajj = -(a[j, j]);
                    }
                    else ajj = -VEC.One;

                    // .. Compute elements 1:j-1 of j-th column.
                    operations.TriangularMultiplyInPlace(Extreme.Mathematics.MatrixTriangle.Upper, Extreme.Mathematics.TransposeOperation.None, diag,
                        j, a, a.Column(j));
                    // Only the j entries above the diagonal are scaled; the diagonal entry already
                    // holds its inverse.
                    operations.MultiplyInPlace(j, ajj, a.Column(j));
                }
            }
            else
            {
                // .. Compute inverse of lower triangular matrix.
                for (j = n - 1; j >= 0; j--)
                {
                    // Columns run right to left, so the trailing block below and to the right of
                    // (j, j) is already inverted when column j uses it.
                    if (nounit)
                    {
                        a[j, j] = OP.Divide(VEC.One, a[j, j]);
                        ajj = -(a[j, j]);
                    }
                    else ajj = -VEC.One;

                    // The last column has no entries below the diagonal, so only its diagonal is
                    // inverted.
                    if (j + 1 < n)
                    {
                        // .. Compute elements j+1:n of j-th column.
                        operations.TriangularMultiplyInPlace(Extreme.Mathematics.MatrixTriangle.Lower, Extreme.Mathematics.TransposeOperation.None, diag,
                            n - j - 1, a.From(j + 1, j + 1), a.ColumnFrom(j + 1, j));
                        // The n - j - 1 entries below the diagonal are scaled by the negated
                        // inverse diagonal, or by -1 for a unit diagonal.
                        operations.MultiplyInPlace(n - j - 1, ajj, a.ColumnFrom(j + 1, j));
                    }
                }
            }
        }

        /// <summary>
        /// ZTRTRI computes the inverse of a complex upper or lower triangular
        /// matrix A.
        /// This is the Level 3 BLAS version of the algorithm.</summary>
        public static void Ztrtri(Extreme.Mathematics.MatrixTriangle uplo, Extreme.Mathematics.MatrixDiagonal diag,
            int n, Collections.Array2D<VEC> a,
            out int info)
        {
            // Argument checks and codes match those of the unblocked routine, with ZTRTRI reported
            // to XERBLA.
            info = 0;
            Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, VEC> operations = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool nounit = false;
            bool upper = false;
            int j = 0;
            int jb = 0;
            int nb = 0;
            int nn = 0;

            // .. Test the input parameters.
            int lda = a.LeadingDimension;
            info = 0;
            upper = uplo == Extreme.Mathematics.MatrixTriangle.Upper;
            nounit = diag == Extreme.Mathematics.MatrixDiagonal.NonUnitDiagonal;
            bool test;
            test = upper || uplo == Extreme.Mathematics.MatrixTriangle.Lower;
            if (!test) info = -1;
            else
            {
                test = nounit || diag == Extreme.Mathematics.MatrixDiagonal.UnitDiagonal;
                if (!test) info = -2;
                else
                {
                    test = n >= 0;
                    if (!test) info = -3;
                    else
                    {
                        test = lda >= Math.Max(1, n);
                        if (!test) info = -5;
                    }
                }
            }
            test = info == 0;
            if (!test)
            {
                operations.XERBLA("ZTRTRI", -info);
                return;
            }

            // .. Quick return if possible
            if (n == 0) return;

            // .. Check for singularity if non-unit.
            if (nounit)
            {
                // info runs over 1-based diagonal positions and is returned as the first one
                // holding zero. A zero at a[2,2] returns info = 3 with a unchanged.
                for (info = 1; info <= n; info++)
                {
                    if (a[info - 1, info - 1] == VEC.Zero) return;
                }
                // Reset after a full scan finds no zero diagonal, so a successful call reports 0.
                info = 0;
            }

            // Determine the block size for this environment.
            nb = LapackRoutines.Ilaenv(1, "ZTRTRI", Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(uplo).ToString() + Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(diag).ToString(), n, -1, -1, -1);
            // Blocking is used only when 1 < nb < n; otherwise a single call to the unblocked
            // inverse covers the whole matrix.
            test = nb > 1 && nb < n;
            if (!test)
            {
                // .. Use unblocked code
                LapackRoutines.O(uplo, diag, n, a, out info);
            }
            else if (upper)
            {
                // .. Compute inverse of upper triangular matrix
                for (j = 0; nb > 0 ? j <= n - 1 : j >= n - 1; j += nb)
                {
                    // Block columns start at 0, nb, 2nb, and so on; the last may be narrower. For
                    // n = 10 and nb = 4 the widths are 4, 4 and 2.
                    jb = Math.Min(nb, n - j);

                    // .. Compute rows 1:j-1 of current block column
                    operations.TriangularMultiplyInPlace(Extreme.Mathematics.MatrixOperationSide.Left, Extreme.Mathematics.MatrixTriangle.Upper, Extreme.Mathematics.TransposeOperation.None, diag,
                        j, jb, VEC.One, a, a.From(0, j));
                    // Solving on the right with the diagonal block, which is still uninverted, and
                    // scaling by -1 gives -inv(A11)*A12*inv(A22). The diagonal block must
                    // therefore be inverted only after this step.
                    operations.TriangularSolveInPlace(Extreme.Mathematics.MatrixOperationSide.Right, Extreme.Mathematics.MatrixTriangle.Upper, Extreme.Mathematics.TransposeOperation.None, diag,
                        j, jb, -VEC.One, a.From(j, j), a.From(0, j));

                    // .. Compute inverse of current diagonal block
                    LapackRoutines.O(Extreme.Mathematics.MatrixTriangle.Upper, diag, jb, a.From(j, j), out info);
                }
            }
            else
            {
                // .. Compute inverse of lower triangular matrix
                nn = ((n - 1) / nb) * nb + 1;
                for (j = nn - 1; -nb > 0 ? j <= 0 : j >= 0; j -= nb)
                {
                    // For n = 10 and nb = 4, the bottom block at j = 8 has width 2; the others
                    // have width 4.
                    jb = Math.Min(nb, n - j);
                    // The bottom block has no rows below it, so only its diagonal block is
                    // inverted.
                    test = j + jb >= n;
                    if (!test)
                    {
                        // .. Compute rows j+jb:n of current block column
                        operations.TriangularMultiplyInPlace(Extreme.Mathematics.MatrixOperationSide.Left, Extreme.Mathematics.MatrixTriangle.Lower, Extreme.Mathematics.TransposeOperation.None, diag,
                            n - j - jb, jb, VEC.One, a.From(j + jb, j + jb), a.From(j + jb, j));
                        operations.TriangularSolveInPlace(Extreme.Mathematics.MatrixOperationSide.Right, Extreme.Mathematics.MatrixTriangle.Lower, Extreme.Mathematics.TransposeOperation.None, diag,
                            n - j - jb, jb, -VEC.One, a.From(j, j), a.From(j + jb, j));
                    }
                    // .. Compute inverse of current diagonal block
                    LapackRoutines.O(Extreme.Mathematics.MatrixTriangle.Lower, diag, jb, a.From(j, j), out info);
                }
            }
        }

        /// <summary>
        /// Reorders the Schur factorization of a complex matrix A = Q*T*Q**H, so that
        /// the diagonal element of T with row index IFST is moved to row ILST.</summary>
        public static void O(char compq, int n,
            Collections.Array2D<VEC> t, Collections.Array2D<VEC> q, int ifst, int ilst, out int info)
        {
            info = 0;
            bool wantq = false;
            int k = 0;
            int m1 = 0;
            int m2 = 0;
            int m3 = 0;
            double cs = 0d;
            VEC sn = VEC.Zero;
            VEC t11 = VEC.Zero;
            VEC t22 = VEC.Zero;
            VEC temp = VEC.Zero;
            bool test;

            // .. Test the input parameters.
            int ldt = t.LeadingDimension;
            // q's leading dimension is checked against n only when compq is 'V'; for 'N', q is
            // never read.
            int ldq = q.LeadingDimension;
            info = 0;
            wantq = compq == 'V';
            test = (compq == 'N') || wantq;
            if (!test) info = -1;
            else
            {
                test = n >= 0;
                if (!test) info = -2;
                else
                {
                    test = ldt >= Math.Max(1, n);
                    if (!test) info = -4;
                    else
                    {
                        test = ldq >= 1 && (!wantq || !(ldq < Math.Max(1, n)));
                        if (!test) info = -6;
                        else
                        {
                            // ifst and ilst are 1-based and must lie in 1..n, giving -7 and -8
                            // respectively when they do not.
                            test = ifst >= 1 && !(ifst > n);
                            if (!test) info = -7;
                            else
                            {
                                test = ilst >= 1 && !(ilst > n);
                                if (!test) info = -8;
                            }
                        }
                    }
                }
            }
            test = info == 0;
            if (!test)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("ZTREXC", -info);
                return;
            }

            // .. Quick return if possible
            if (n == 1 || ifst == ilst) return;

            // The element moves by swapping adjacent diagonal pairs one step at a time; m1, m2 and
            // m3 set the first pair, the last pair and the step direction.
            if (ifst < ilst)
            {
                // .. Move the element down.
                m1 = 0;
                m2 = -1;
                m3 = 1;
            }
            else
            {
                // .. Move the element up.
                m1 = -1;
                m2 = 0;
                m3 = -1;
            }

            // k is the 0-based upper index of the pair being swapped. For ifst = 2 and ilst = 5, k
            // runs 1, 2, 3, moving the entry from row 1 to row 4. For ifst = 5 and ilst = 2, k
            // runs 3, 2, 1.
            for (k = ifst + m1 - 1; m3 > 0 ? k <= ilst + m2 - 1 : k >= ilst + m2 - 1; k += m3)
            {
                // .. Interchange the k-th and (k+1)-th diagonal elements.
                t11 = t[k, k];
                // Both diagonal values are read before the rotation so they can be written back
                // swapped afterwards.
                t22 = t[k + 1, k + 1];

                // .. Determine the transformation to perform the interchange.
                LapackRoutines.O(t[k, k + 1], OP.Subtract(t22, t11), out cs, out sn, out temp);

                // .. Apply transformation to the matrix T.
                if (k + 3 <= n) LapackRoutines.ZROT(n - k - 2, t.RowFrom(k, k + 2), t.RowFrom(k + 1, k + 2), cs, sn);
                // The first k entries of columns k and k+1 are rotated with the conjugate sine,
                // applying the same unitary transformation from the right.
                LapackRoutines.ZROT(k, t.Column(k), t.Column(k + 1), cs, VEC.Conjugate(sn));

                // The diagonal entries are assigned directly, exchanging places, rather than being
                // taken from the rotation.
                t[k, k] = t22;
                t[k + 1, k + 1] = t11;

                if (wantq)
                {
                    // .. Accumulate transformation in the matrix Q.
                    LapackRoutines.ZROT(n, q.Column(k), q.Column(k + 1), cs, VEC.Conjugate(sn));
                }
            }
        }

        /// <summary>
        /// Computes some or all of the right and/or left eigenvectors of a complex
        /// upper triangular matrix T (ZTREVC).
        /// The right eigenvector x and the left eigenvector y of T corresponding to
        /// an eigenvalue w are defined by:
        ///
        ///                 T * x = w * x,     (y**H) * T = w * (y**H)
        ///
        /// where y**H denotes the conjugate transpose of the vector y.
        /// The routine may either return the matrices X and/or Y of right and left
        /// eigenvectors of T, or the products Q*X and/or Q*Y, where Q is an input
        /// matrix. Each eigenvector is normalized so that its element of largest
        /// magnitude has magnitude 1.
        /// </summary>
        public static void O(Extreme.Mathematics.MatrixOperationSide side, char howmny,
            Collections.Array1D<bool> select, int n, Collections.Array2D<VEC> t,
            Collections.Array2D<VEC> vl, Collections.Array2D<VEC> vr, int mm,
            out int m, Collections.Array1D<VEC> work, Collections.Array1D<double> rwork,
            out int info)
        {
            m = 0;
            info = 0;
            Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, VEC> operations = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool allv = false;
            bool bothv = false;
            bool leftv = false;
            bool over = false;
            bool rightv = false;
            bool somev = false;
            int i = 0;
            int ii = 0;
            int ivec = 0;
            int j = 0;
            int k = 0;
            int ki = 0;
            double ovfl = 0d;
            double remax = 0d;
            double scale = 0d;
            double smin = 0d;
            double smlnum = 0d;
            double ulp = 0d;
            double unfl = 0d;
            int ldt = t.LeadingDimension;
            int ldvl = vl.LeadingDimension;
            int ldvr = vr.LeadingDimension;
            // The cabs1 delegate is created on the first call that finds ahe null and is reused
            // after that.
            if (ahe == null) ahe = new System.Func<VEC, double>(Cabs1);
            System.Func<VEC, double> cabs1 = ahe;
            Collections.Array1D<VEC> column;
            Collections.ArraySlice<VEC> row;
            bool test;

            // .. Decode and test the input parameters.
            bothv = side == Extreme.Mathematics.MatrixOperationSide.Left;
            rightv = side == Extreme.Mathematics.MatrixOperationSide.Right || bothv;
            leftv = side == 0 || bothv;
            allv = howmny == 'A';
            over = howmny == 'B';
            somev = howmny == 'S';

            // .. Count the number of eigenvectors to be computed.
            if (somev)
            {
                // With howmny 'S', m counts the selected eigenvalues; otherwise every eigenvalue
                // gets a vector and m = n. m is set before the checks because mm is tested against
                // it.
                m = 0;
                for (j = 0; j < n; j++)
                {
                    if (select[j]) m = m + 1;
                }
            }
            else m = n;

            info = 0;
            test = rightv || leftv;
            if (!test) info = -1;
            else
            {
                test = allv || over || somev;
                if (!test) info = -2;
                else
                {
                    test = n >= 0;
                    if (!test) info = -4;
                    else
                    {
                        test = ldt >= Math.Max(1, n);
                        if (!test) info = -6;
                        else
                        {
                            // vl and vr need a leading dimension of at least n only when that side
                            // is being computed.
                            test = ldvl >= 1 && (!leftv || !(ldvl < n));
                            if (!test) info = -8;
                            else
                            {
                                test = ldvr >= 1 && (!rightv || !(ldvr < n));
                                if (!test) info = -10;
                                else
                                {
                                    test = mm >= m;
                                    if (!test) info = -11;
                                }
                            }
                        }
                    }
                }
            }
            test = info == 0;
            if (!test)
            {
                operations.XERBLA("ZTREVC", -info);
                return;
            }

            // .. Quick return if possible.
            if (n == 0) return;

            // .. Set the constants to control overflow.
            unfl = LapackRoutines.DLAMCH('S');
            ovfl = 1d / unfl;
            LapackRoutines.Ignore(ref unfl, ref ovfl);
            ulp = LapackRoutines.DLAMCH('P');
            // smlnum grows with n and shrinks with precision. It is the floor used below for
            // perturbed diagonal entries.
            smlnum = unfl * (n / ulp);

            // .. Store the diagonal elements of T in working array WORK.
            for (i = 0; i < n; i++)
            {
                // work[n..2n-1] keeps a copy of T's diagonal, because the solves below shift the
                // diagonal in place and it must be restored after each eigenvector.
                work[i + n] = t[i, i];
            }

            // .. Compute 1-norm of each column of strictly upper triangular
            // part of T to control overflow in triangular solver.
            rwork[0] = 0d;
            for (j = 1; j < n; j++)
            {
                // rwork[j] holds the 1-norm of the strictly upper part of column j. ZLATRS
                // receives these column norms to guard its triangular solve against overflow.
                rwork[j] = operations.RealOneNorm(j, t.Column(j));
            }

            if (rightv)
            {
                // .. Compute right eigenvectors.
                ivec = m - 1;
                // Right eigenvectors are built from the last eigenvalue backwards, and ivec counts
                // down from m-1 so that selected vectors fill vr's columns in increasing
                // eigenvalue order.
                for (ki = n - 1; ki >= 0; ki--)
                {
                    column = t.Column(ki);
                    if (somev && !select[ki]) continue;

                    // smin is the smallest magnitude allowed on the shifted diagonal: relative to
                    // the current eigenvalue but never below smlnum.
                    smin = Math.Max(ulp * cabs1(t[ki, ki]), smlnum);

                    work[0] = VEC.One;

                    // .. Form right-hand side.
                    for (k = 0; k < ki; k++)
                    {
                        // The right-hand side is minus the part of column ki above the diagonal.
                        work[k] = -column[k];
                    }

                    // .. Solve the triangular system:
                    // (T(1:KI-1,1:KI-1) - T(KI,KI))*X = SCALE*WORK.
                    for (k = 0; k < ki; k++)
                    {
                        // The diagonal above ki is shifted by the eigenvalue T[ki,ki]. Entries
                        // that become smaller than smin are replaced by smin, so the near-singular
                        // system stays solvable.
                        t[k, k] = t[k, k] - column[ki];
                        if (cabs1(t[k, k]) < smin) t[k, k] = new VEC(smin);
                    }

                    if (ki > 0)
                    {
                        ManagedLapack.ZLATRS(Extreme.Mathematics.MatrixTriangle.Upper, Extreme.Mathematics.TransposeOperation.None, Extreme.Mathematics.MatrixDiagonal.NonUnitDiagonal, Extreme.Mathematics.MatrixNorm.OneNorm,
                            ki, t, work.From(0), out scale, rwork, out info);
                        // The solve may scale the solution down; scale is stored as the ki-th
                        // component so the vector still satisfies (T - w)x = 0 up to that common
                        // factor.
                        work[ki] = new VEC(scale);
                    }

                    // .. Copy the vector x or Q*x to VR and normalize.
                    if (!over)
                    {
                        // With 'A' or 'S', only the first ki+1 entries are nonzero; the vector is
                        // scaled so its largest entry has cabs1 value 1.
                        operations.Copy(ki + 1, work.From(0), vr.Column(ivec));
                        ii = operations.AbsoluteMaxIndex(ki + 1, vr.Column(ivec));
                        remax = 1d / cabs1(vr[ii, ivec]);
                        operations.MultiplyInPlace(ki + 1, remax, vr.Column(ivec));
                        ArrayKernels.O<VEC>(n - ki - 1, VEC.Zero, vr.ColumnFrom(ki + 1, ivec));
                    }
                    else
                    {
                        if (ki > 0)
                        {
                            // With 'B', vr holds Q on input. Column ki becomes Q[:,0..ki-1]*x plus
                            // scale times its old value, which gives Q*x, because the ki-th
                            // component of x is scale.
                            operations.MultiplyAndAddInPlace(Extreme.Mathematics.TransposeOperation.None, n, ki, VEC.One, vr,
                                work.From(0), new VEC(scale), vr.Column(ki));
                        }
                        // The index is searched over the full column because after
                        // back-transformation every row may be nonzero.
                        ii = operations.AbsoluteMaxIndex(n, vr.Column(ki));
                        remax = 1d / cabs1(vr[ii, ki]);
                        operations.MultiplyInPlace(n, remax, vr.Column(ki));
                    }

                    // .. Set back the original diagonal elements of T.
                    for (k = 0; k < ki; k++)
                    {
                        // The diagonal is restored before the next eigenvalue, which needs the
                        // unshifted values.
                        t[k, k] = work[k + n];
                    }

                    ivec--;
                }
            }

            if (leftv)
            {
                // .. Compute left eigenvectors.
                ivec = 0;
                // Left eigenvectors run from the first eigenvalue forwards, filling vl's columns
                // in increasing order.
                for (ki = 0; ki < n; ki++)
                {
                    row = t.Row(ki);
                    column = t.Column(ki);
                    if (somev && !select[ki]) continue;

                    smin = Math.Max(ulp * cabs1(t[ki, ki]), smlnum);

                    work[n - 1] = VEC.One;

                    // .. Form right-hand side.
                    for (k = ki + 1; k < n; k++)
                    {
                        // The right-hand side is minus the conjugate of row ki to the right of the
                        // diagonal, which matches a solve with the conjugate transpose.
                        work[k] = -VEC.Conjugate(row[k]);
                    }

                    // .. Solve the triangular system:
                    // (T(KI+1:N,KI+1:N) - T(KI,KI))**H*X = SCALE*WORK.
                    for (k = ki + 1; k < n; k++)
                    {
                        // Only the trailing diagonal below ki is shifted and floored at smin; the
                        // leading part is not used by this solve.
                        t[k, k] = t[k, k] - column[ki];
                        if (cabs1(t[k, k]) < smin) t[k, k] = new VEC(smin);
                    }

                    if (ki + 1 < n)
                    {
                        // The trailing block from (ki+1, ki+1) is solved in conjugate-transpose
                        // form, overwriting work[ki+1..n-1].
                        ManagedLapack.ZLATRS(Extreme.Mathematics.MatrixTriangle.Upper, Extreme.Mathematics.TransposeOperation.ConjugateTranspose, Extreme.Mathematics.MatrixDiagonal.NonUnitDiagonal, Extreme.Mathematics.MatrixNorm.OneNorm,
                            n - ki - 1, t.From(ki + 1, ki + 1), work.From(ki + 1), out scale, rwork, out info);
                        work[ki] = new VEC(scale);
                    }

                    // .. Copy the vector y or Q*y to VL and normalize.
                    if (!over)
                    {
                        operations.Copy(n - ki, work.From(ki), vl.ColumnFrom(ki, ivec));
                        // AbsoluteMaxIndex returns an index within the slice starting at row ki,
                        // so ki is added to address the row in vl.
                        ii = operations.AbsoluteMaxIndex(n - ki, vl.ColumnFrom(ki, ivec)) + ki;
                        remax = 1d / cabs1(vl[ii, ivec]);
                        operations.MultiplyInPlace(n - ki, remax, vl.ColumnFrom(ki, ivec));
                        ArrayKernels.O<VEC>(ki, VEC.Zero, vl.Column(ivec));
                    }
                    else
                    {
                        if (ki + 1 < n)
                        {
                            // With 'B', the trailing columns of vl (its Q) are combined with y's
                            // trailing part, and column ki is scaled by scale, forming Q*y.
                            operations.MultiplyAndAddInPlace(Extreme.Mathematics.TransposeOperation.None, n, n - ki - 1, VEC.One, vl.From(0, ki + 1),
                                work.From(ki + 1), new VEC(scale), vl.Column(ki));
                        }
                        ii = operations.AbsoluteMaxIndex(n, vl.Column(ki));
                        remax = 1d / cabs1(vl[ii, ki]);
                        operations.MultiplyInPlace(n, remax, vl.Column(ki));
                    }

                    // .. Set back the original diagonal elements of T.
                    for (k = ki + 1; k < n; k++)
                    {
                        // The trailing diagonal is restored from the saved copy before the next
                        // eigenvalue.
                        t[k, k] = work[k + n];
                    }

                    ivec++;
                }
            }
        }
    }
}
