using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// The Hermitian eigenvalue driver that GenericLapack calls as GenericLapackRoutines&lt;T&gt;.Heevd (ZHEEVD), with the
    /// reduction to tridiagonal form ZHETRD and its panel step ZLATRD, in the form of the double complex
    /// ones (LapackRoutines.HermitianEigenvaluesAndBandCholesky, LapackRoutines.HermitianInverseAndTridiagonal, LapackRoutines.HermitianTridiagonal).
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        public static void Heevd(char jobz, MatrixTriangle uplo, int order, Array2D<Complex<A>> matrix, Array1D<A> eigenvalues, Array1D<Complex<A>> work, int workLength, Array1D<A> realWork, int realWorkLength, Array1D<int> integerWork, int integerWorkLength, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            info = 0;
            bool lower = false;
            bool query = false;
            bool wantVectors = false;
            int innerInfo = 0;
            int scaleCount = 0;
            int offDiagonalIndex = 0;
            int realWorkIndex = 0;
            int tauIndex = 0;
            int work2Index = 0;
            int workIndex = 0;
            int scaled = 0;
            int optimalIntegerWork = 0;
            int minIntegerWork = 0;
            int realWorkRemaining = 0;
            int workRemaining = 0;
            int work2Remaining = 0;
            int optimalWork = 0;
            int optimalRealWork = 0;
            int minRealWork = 0;
            int minWork = 0;
            A matrixNorm = zero;
            A bigNumber = zero;
            A precision = zero;
            A maxScale = zero;
            A minScale = zero;
            A safeMinimum = zero;
            A sigma = zero;
            A smallNumber = zero;
            int leadingDimension = matrix.LeadingDimension;
            wantVectors = jobz == 'V';
            lower = uplo == MatrixTriangle.Lower;
            // A length of -1 in any of the three work arrays asks only for sizes. Length checks
            // are skipped and the method returns after filling element 0 of each array.
            query = workLength == -1 || realWorkLength == -1 || integerWorkLength == -1;
            info = 0;
            if (!(wantVectors || jobz == 'N')) info = -1;
            else
                if (!(lower || uplo == MatrixTriangle.Upper)) info = -2;
                else
                    if (order < 0) info = -3;
                    else
                        if (leadingDimension < Math.Max(1, order)) info = -5;
            if (info == 0)
            {
                if (order <= 1)
                {
                    minWork = 1;
                    minRealWork = 1;
                    minIntegerWork = 1;
                    optimalWork = minWork;
                    optimalRealWork = minRealWork;
                    optimalIntegerWork = minIntegerWork;

                }
                else
                {
                    if (wantVectors)
                    {
                        // With vectors, the complex workspace must hold tau (order), the
                        // order-by-order eigenvector matrix and order more scratch entries. For
                        // order=3 that is 6+9=15.
                        minWork = 2 * order + order * order;
                        minRealWork = 5 * order + 2 * (int)Elementary.Pow(order, 2) + 1;
                        minIntegerWork = 5 * order + 3;
                    }
                    else
                    {
                        minWork = order + 1;
                        minRealWork = order;
                        minIntegerWork = 1;
                    }
                    // The optimal size adds order to the tridiagonal reduction's preferred block
                    // workspace, but is never below the minimum.
                        optimalWork = Math.Max(minWork, order + order * Ilaenv(1, "ZHETRD", ManagedLapack.ToLapackChar(uplo).ToString(), order, -1, -1, -1));
                    optimalRealWork = minRealWork;
                    optimalIntegerWork = minIntegerWork;
                }
                // Sizes are written before the length checks so that a workspace query (any length
                // of -1) returns them. The same values are written again at the end because the
                // work arrays are overwritten during the computation.
                work[0] = new Complex<A>(Operations<A>.FromInt32(optimalWork));
                realWork[0] = Operations<A>.FromInt32(optimalRealWork);
                integerWork[0] = optimalIntegerWork;
                if (workLength < minWork && !query) info = -8;
                else
                    if (realWorkLength < minRealWork && !query) info = -10;
                    else
                        if (integerWorkLength < minIntegerWork && !query) info = -12;
            }
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZHEEVD", -info);
                return;
            }
            else
                if (query) return;
            // Quick return if possible.
            if (order == 0)
                return;
            if (order == 1)
            {
                // A 1x1 Hermitian matrix has a real diagonal, which is its only eigenvalue, and
                // the unit eigenvector is 1.
                eigenvalues[0] = matrix[0, 0].Re;
                if (wantVectors) matrix[0, 0] = Complex<A>.One;
                return;
            }
            // Get machine constants.
            safeMinimum = DLAMCH('S');
            precision = DLAMCH('P');
            smallNumber = div(safeMinimum, precision);
            bigNumber = div(one, smallNumber);
            minScale = Operations<A>.Sqrt(smallNumber);
            maxScale = Operations<A>.Sqrt(bigNumber);
            // Scale matrix to allowable range, if necessary.
            matrixNorm = HermitianNorm(MatrixNorm.Maximum, uplo, order, matrix, realWork);
            scaled = 0;
            // Scale only when the largest entry is positive but below sqrt(safeMinimum/precision),
            // or above its reciprocal's square root. A zero matrix stays unscaled, which avoids a
            // division by zero when computing sigma.
            if (gt(matrixNorm, zero) && lt(matrixNorm, minScale))
            {
                scaled = 1;
                sigma = div(minScale, matrixNorm);
            }
            else
                if (gt(matrixNorm, maxScale))
                {
                    scaled = 1;
                    sigma = div(maxScale, matrixNorm);
                }
            if (scaled == 1)
            {
                    O(ManagedLapack.ToLapackChar(uplo), 0, 0, one, sigma, order, order, matrix, out info);
            }
            // Call ZHETRD to reduce Hermitian matrix to tridiagonal form.
            offDiagonalIndex = 0;
            tauIndex = 0;
            // Workspace layout in the complex work array: tau takes order entries from 0, the
            // order-by-order eigenvector matrix follows, then the remaining scratch. For example,
            // with order=4, tau is 0..3, the vectors are 4..19 and the scratch starts at 20.
            workIndex = tauIndex + order;
            // The off-diagonal of the tridiagonal form sits at the start of realWork, and the
            // tridiagonal eigensolver's real scratch begins just after it.
            realWorkIndex = offDiagonalIndex + order;
            work2Index = workIndex + order * order;
            workRemaining = workLength - workIndex;
            work2Remaining = workLength - work2Index;
            realWorkRemaining = realWorkLength - realWorkIndex;
                O(uplo, order, matrix, eigenvalues, realWork.From(offDiagonalIndex), work.From(tauIndex), work.From(workIndex), workRemaining, out innerInfo);
            // For eigenvalues only, solve the tridiagonal problem directly. For eigenvectors,
            // compute those of the tridiagonal matrix, apply the unitary reduction to them
            // and copy the result into the matrix.
            if (!wantVectors)
            {
                DSTERF(order, eigenvalues, realWork.From(offDiagonalIndex), out info);
            }
            else
            {
                    O('I', order, eigenvalues, realWork.From(offDiagonalIndex), work.AsArray2DFrom(workIndex, order), work.From(work2Index), work2Remaining, realWork.From(realWorkIndex), realWorkRemaining, integerWork, integerWorkLength, out info);
                // Apply the unitary reflectors from the tridiagonal reduction, stored in matrix
                // and tau, to the tridiagonal eigenvectors. The order matters: this must follow
                // the eigensolve and come before the copy into matrix.
                    O(MatrixOperationSide.Left, uplo, TransposeOperation.None, order, order, matrix, work.From(tauIndex), work.AsArray2DFrom(workIndex, order), work.From(work2Index), work2Remaining, out innerInfo);
                // Copy the back-transformed eigenvectors from the workspace over the input matrix,
                // which the method returns as its eigenvector result.
                O(MatrixTriangle.Both, order, order, work.AsArray2DFrom(workIndex, order), matrix);
            }
            // If matrix was scaled, then rescale eigenvalues appropriately.
            if (scaled == 1)
            {
                if (info == 0)
                {
                    scaleCount = order;
                }
                else
                {
                    scaleCount = info - 1;
                }
                CoreImplementations<A>.Blas.MultiplyInPlace(scaleCount, div(one, sigma), eigenvalues);
            }
            work[0] = new Complex<A>(Operations<A>.FromInt32(optimalWork));
            realWork[0] = Operations<A>.FromInt32(optimalRealWork);
            integerWork[0] = optimalIntegerWork;
        }

        /// <summary>
        /// Blocked tridiagonal reduction. It computes the same result as the unblocked version,
        /// using panels of blockSize columns and Hermitian rank-2k updates. Calling with workLength
        /// = -1 only stores the optimal work size n * blockSize in work[0]. Otherwise workLength
        /// must be at least 1. A smaller workLength lowers the block size or falls back to the
        /// unblocked code.
        /// </summary>
        public static void O(MatrixTriangle triangle, int n, Array2D<Complex<A>> matrix, Array1D<A> d, Array1D<A> offDiagonal, Array1D<Complex<A>> tau, Array1D<Complex<A>> work, int workLength, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            info = 0;
            var lapack = CoreImplementations<A>.Blas;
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
            upper = triangle == MatrixTriangle.Upper;
            queryOnly = workLength == -1;
            bool condition = upper || triangle == MatrixTriangle.Lower;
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
                blockSize = Ilaenv(1, "ZHETRD", ManagedLapack.ToLapackChar(triangle).ToString(), n, -1, -1, -1);
                optimalWork = n * blockSize;
                work[0] = new Complex<A>(Operations<A>.FromInt32(optimalWork));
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
                    work[0] = new Complex<A>(one);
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
                        crossover = System.Math.Max(blockSize, Ilaenv(3, "ZHETRD", ManagedLapack.ToLapackChar(triangle).ToString(), n, -1, -1, -1));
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
                                minBlockSize = Ilaenv(2, "ZHETRD", ManagedLapack.ToLapackChar(triangle).ToString(), n, -1, -1, -1);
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
                            lapack.HermitianRankUpdate(triangle, TransposeOperation.None, i, blockSize, (-Complex<A>.One), matrix.From(0, i), work.AsArray2DFrom(0, ldwork), Operations<A>.One, matrix);
                            j = i;
                            while (j < i + blockSize)
                            {
                                // The panel reduction left 1 in the superdiagonal positions,
                                // because those entries also serve as reflector vectors. The real
                                // off-diagonal values are restored here.
                                matrix[j - 1, j] = new Complex<A>(offDiagonal[j - 1]);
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
                            lapack.HermitianRankUpdate(triangle, TransposeOperation.None, n - i - blockSize, blockSize, (-Complex<A>.One), matrix.From(i + blockSize, i), work.AsArray2DFrom(blockSize, ldwork), Operations<A>.One, matrix.From(i + blockSize, i + blockSize));
                            j = i;
                            while (j < i + blockSize)
                            {
                                matrix[j + 1, j] = new Complex<A>(offDiagonal[j]);
                                d[j] = matrix[j, j].Re;
                                j++;
                            }
                            i += blockSize;
                        }
                        O(triangle, n - i, matrix.From(i, i), d.From(i), offDiagonal.From(i), tau.From(i), out iinfo);
                    }
                    // work[0] reports the optimal size from the query, not the size actually used.
                    work[0] = new Complex<A>(Operations<A>.FromInt32(optimalWork));
                }
            }
        }

        /// <summary>
        /// ZLATRD: reduces nb rows and columns of the Hermitian matrix a (the last ones for
        /// uplo Upper, the first ones for Lower) to real tridiagonal form by a unitary
        /// similarity, and returns the n by nb matrix w needed to update the rest as
        /// A := A - V W^H - W V^H. e gets the off-diagonal entries, tau the reflector scalars.
        /// </summary>
        public static void ZLATRD(MatrixTriangle uplo, int n, int nb, Array2D<Complex<A>> a, Array1D<A> e, Array1D<Complex<A>> tau, Array2D<Complex<A>> w)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            if (n <= 0) return;
            Complex<A> alpha;
            if (uplo == MatrixTriangle.Upper)
            {
                // Reduce the last nb columns of the upper triangle. i is one-based.
                for (int i = n; i >= n - nb + 1; i--)
                {
                    int iw = i - n + nb;
                    int ci = i - 1;
                    int ciw = iw - 1;
                    if (i < n)
                    {
                        // Update a(1:i, i).
                        a[ci, ci] = new Complex<A>(a[ci, ci].Re);
                        for (int r = 0; r < i; r++)
                        {
                            Complex<A> sum = Complex<A>.Zero;
                            for (int c = 0; c < n - i; c++)
                            {
                                sum += (a[r, i + c] * Complex<A>.Conjugate(w[ci, ciw + 1 + c]));
                                sum += (w[r, ciw + 1 + c] * Complex<A>.Conjugate(a[ci, i + c]));
                            }
                            a[r, ci] -= sum;
                        }
                        a[ci, ci] = new Complex<A>(a[ci, ci].Re);
                    }
                    if (i > 1)
                    {
                        // The reflector H(i) that annihilates a(1:i-2, i).
                        alpha = a[ci - 1, ci];
                        V(i - 1, ref alpha, a.ColumnFrom(0, ci), out Complex<A> taui);
                        tau[ci - 1] = taui;
                        e[ci - 1] = alpha.Re;
                        a[ci - 1, ci] = Complex<A>.One;

                        // w(1:i-1, iw) = A(1:i-1, 1:i-1) * v, A Hermitian from its upper triangle.
                        for (int r = 0; r < i - 1; r++)
                        {
                            Complex<A> sum = Complex<A>.Zero;
                            for (int c = 0; c < i - 1; c++)
                            {
                                Complex<A> h = r < c ? a[r, c] : r > c ? Complex<A>.Conjugate(a[c, r]) : new Complex<A>(a[r, r].Re);
                                sum += (h * a[c, ci]);
                            }
                            w[r, ciw] = sum;
                        }
                        if (i < n)
                        {
                            // w(i+1:n, iw) = W(1:i-1, iw+1:nb)^H v, then w(1:i-1, iw) -= A(1:i-1, i+1:n) * that.
                            for (int c = 0; c < n - i; c++)
                            {
                                Complex<A> sum = Complex<A>.Zero;
                                for (int r = 0; r < i - 1; r++)
                                    sum += (Complex<A>.Conjugate(w[r, ciw + 1 + c]) * a[r, ci]);
                                w[i + c, ciw] = sum;
                            }
                            for (int r = 0; r < i - 1; r++)
                            {
                                Complex<A> sum = Complex<A>.Zero;
                                for (int c = 0; c < n - i; c++)
                                    sum += (a[r, i + c] * w[i + c, ciw]);
                                w[r, ciw] -= sum;
                            }
                            // w(i+1:n, iw) = A(1:i-1, i+1:n)^H v, then w(1:i-1, iw) -= W(1:i-1, iw+1:nb) * that.
                            for (int c = 0; c < n - i; c++)
                            {
                                Complex<A> sum = Complex<A>.Zero;
                                for (int r = 0; r < i - 1; r++)
                                    sum += (Complex<A>.Conjugate(a[r, i + c]) * a[r, ci]);
                                w[i + c, ciw] = sum;
                            }
                            for (int r = 0; r < i - 1; r++)
                            {
                                Complex<A> sum = Complex<A>.Zero;
                                for (int c = 0; c < n - i; c++)
                                    sum += (w[r, ciw + 1 + c] * w[i + c, ciw]);
                                w[r, ciw] -= sum;
                            }
                        }
                        Complex<A> dot = Complex<A>.Zero;
                        for (int r = 0; r < i - 1; r++)
                        {
                            w[r, ciw] = (taui * w[r, ciw]);
                            dot += (Complex<A>.Conjugate(w[r, ciw]) * a[r, ci]);
                        }
                        alpha = ((Operations<A>.Negate(half) * taui) * dot);
                        for (int r = 0; r < i - 1; r++)
                            w[r, ciw] += (alpha * a[r, ci]);
                    }
                }
            }
            else
            {
                // Reduce the first nb columns of the lower triangle. i is one-based.
                for (int i = 1; i <= nb; i++)
                {
                    int ci = i - 1;
                    // Update a(i:n, i).
                    a[ci, ci] = new Complex<A>(a[ci, ci].Re);
                    for (int r = ci; r < n; r++)
                    {
                        Complex<A> sum = Complex<A>.Zero;
                        for (int c = 0; c < i - 1; c++)
                        {
                            sum += (a[r, c] * Complex<A>.Conjugate(w[ci, c]));
                            sum += (w[r, c] * Complex<A>.Conjugate(a[ci, c]));
                        }
                        a[r, ci] -= sum;
                    }
                    a[ci, ci] = new Complex<A>(a[ci, ci].Re);
                    if (i < n)
                    {
                        // The reflector H(i) that annihilates a(i+2:n, i).
                        alpha = a[ci + 1, ci];
                        V(n - i, ref alpha, a.ColumnFrom(Math.Min(i + 2, n) - 1, ci), out Complex<A> taui);
                        tau[ci] = taui;
                        e[ci] = alpha.Re;
                        a[ci + 1, ci] = Complex<A>.One;

                        // w(i+1:n, i) = A(i+1:n, i+1:n) * v, A Hermitian from its lower triangle.
                        for (int r = i; r < n; r++)
                        {
                            Complex<A> sum = Complex<A>.Zero;
                            for (int c = i; c < n; c++)
                            {
                                Complex<A> h = r > c ? a[r, c] : r < c ? Complex<A>.Conjugate(a[c, r]) : new Complex<A>(a[r, r].Re);
                                sum += (h * a[c, ci]);
                            }
                            w[r, ci] = sum;
                        }
                        // w(1:i-1, i) = W(i+1:n, 1:i-1)^H v, then w(i+1:n, i) -= A(i+1:n, 1:i-1) * that.
                        for (int c = 0; c < i - 1; c++)
                        {
                            Complex<A> sum = Complex<A>.Zero;
                            for (int r = i; r < n; r++)
                                sum += (Complex<A>.Conjugate(w[r, c]) * a[r, ci]);
                            w[c, ci] = sum;
                        }
                        for (int r = i; r < n; r++)
                        {
                            Complex<A> sum = Complex<A>.Zero;
                            for (int c = 0; c < i - 1; c++)
                                sum += (a[r, c] * w[c, ci]);
                            w[r, ci] -= sum;
                        }
                        // w(1:i-1, i) = A(i+1:n, 1:i-1)^H v, then w(i+1:n, i) -= W(i+1:n, 1:i-1) * that.
                        for (int c = 0; c < i - 1; c++)
                        {
                            Complex<A> sum = Complex<A>.Zero;
                            for (int r = i; r < n; r++)
                                sum += (Complex<A>.Conjugate(a[r, c]) * a[r, ci]);
                            w[c, ci] = sum;
                        }
                        for (int r = i; r < n; r++)
                        {
                            Complex<A> sum = Complex<A>.Zero;
                            for (int c = 0; c < i - 1; c++)
                                sum += (w[r, c] * w[c, ci]);
                            w[r, ci] -= sum;
                        }
                        Complex<A> dot = Complex<A>.Zero;
                        for (int r = i; r < n; r++)
                        {
                            w[r, ci] = (taui * w[r, ci]);
                            dot += (Complex<A>.Conjugate(w[r, ci]) * a[r, ci]);
                        }
                        alpha = ((Operations<A>.Negate(half) * taui) * dot);
                        for (int r = i; r < n; r++)
                            w[r, ci] += (alpha * a[r, ci]);
                    }
                }
            }
        }
    }
}
