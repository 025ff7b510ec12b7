using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme
{
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// Computes the inverse of a complex Hermitian indefinite matrix A using the 
        /// factorization A = U*D*U' or A = L*D*L' computed by ZHETRF.
        /// </summary>
        /// <param name="triangle">Specifies whether the upper or lower triangular part
        /// of the matrix A is to be referenced.</param>
        /// <param name="n">Specifies the order of the matrix A.</param>
        /// <param name="a">Dimension (N, N). On entry, the N-by-N matrix A as lower or upper triangular
        /// depending on the value of iuplo. This matrix is replaced by the upper or 
        /// lower triangular part of the inverse of A. (only calculated).</param>
        /// <param name="ipiv">Dimension(N).Contains details of the interchanges and the block structure
        /// of D as determined by ZHETRF.</param>
        /// <param name="work">Dimension(N).</param>
        /// <param name="info">= 0:  successful exit.</param>
        /// <remarks>Reference: http://www.netlib.org/lapack/lapack-3.1.1/SRC/zhetri.f</remarks>
        public static void Hetri(MatrixTriangle triangle, int n,
            Array2D<Complex<A>> a, Array1D<int> ipiv, Array1D<Complex<A>> work, out int info)
        {
            info = 0;
            bool upper;

            A cak, cd, ct, p;
            int i, k, kp, kstep;
            Complex<A> temp;
            int lda = a.LeadingDimension;

            info = 0;
            upper = triangle == MatrixTriangle.Upper;
            if (!upper && triangle != MatrixTriangle.Lower)
                info = -1;
            else if (n < 0)
                info = -2;
            else if (lda < System.Math.Max(1, n))
                info = -4;

            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZHETRI", -info);
                return;
            }
            // Argument errors are reported before this point, so n equal to zero returns with info
            // still 0.
            if (n <= 0)
                return;
            if (upper)
            {
                // Check that the diagonal matrix D (overwritten by THETRF) is nonsingular.
                for (k = n; k >= 1; k--)
                {
                    // Only 1x1 blocks are tested, since a zero diagonal in a 2x2 block does not
                    // make that block singular. The returned info is the one-based index of the
                    // zero pivot, and a is left unchanged.
                    if ((ipiv[k - 1] > 0) && (a[k - 1, k - 1] == Complex<A>.Zero))
                    {
                        info = k;
                        return;
                    }
                }
            }
            else
            {
                // Check that the diagonal matrix D (overwritten by THETRF) is nonsingular.
                for (k = 1; k <= n; k++)
                {
                    if ((ipiv[k - 1] > 0) && (a[k - 1, k - 1] == Complex<A>.Zero))
                    {
                        info = k;
                        return;
                    }
                }
            }

            // Compute inv(A)
            info = 0;
            if (upper)
            {
                // Compute inv(A) from the factorization A = U*D*U'.
                // K is the main loop index, increasing from 1 to N in steps of 1 or 2, depending on the 
                // size of the diagonal blocks.
                k = 0;
                // The upper form walks from the top-left down, since each step needs the already
                // inverted leading block of order k.
                while (k + 1 <= n)
                {
                    // A positive pivot marks a 1x1 block; the loop then advances by one, otherwise
                    // by two.
                    if (ipiv[k] > 0)
                    {
                        // 1 x 1 diagonal block.
                        // Invert the diagonal block.
                        a[k, k] = new Complex<A>(Operations<A>.Divide.Invoke(Operations<A>.One, a[k, k].Re));

                        // Compute column k of the inverse.
                        if (k + 1 > 1)
                        {
                            // The old column is kept in work because the multiply below overwrites
                            // column k, and the diagonal correction still needs the old values for
                            // the dot product.
                            CoreImplementations<A>.Blas.Copy(k, a.Column(k), work);
                            CoreImplementations<A>.Blas.HermitianMultiplyAndAddInPlace(triangle, k,
                                -Complex<A>.One, a, work,
                                Complex<A>.Zero, a.Column(k));

                            // Only the real part of the dot product is subtracted, so the diagonal
                            // of the Hermitian inverse stays real.
                            a[k, k] = Operations<Complex<A>>.Subtract.Invoke(a[k, k],
                                CoreImplementations<A>.Blas.ConjugateDotProduct(k, work, a.Column(k)).Re);
                        }
                        kstep = 1;
                    }
                    else
                    {
                        // 2 x 2 diagonal block.
                        // Invert the diagonal block.
                        cak = Complex<A>.Abs(a[k, k + 1]);
                        // Dividing by |b| before multiplying keeps ct*cd near 1 in scale, which
                        // limits overflow and cancellation compared with forming a*c-|b|^2
                        // directly.
                        ct = Operations<A>.Divide.Invoke(a[k, k].Re, cak);
                        cd = Operations<A>.Divide.Invoke(a[k + 1, k + 1].Re, cak);
                        temp = Operations<Complex<A>>.Divide.Invoke(a[k, k + 1], new Complex<A>(cak));
                        // The 2x2 block [[a,b],[conj b,c]] is inverted after scaling by |b|:
                        // ct=a/|b|, cd=c/|b|, so p = |b|*(ct*cd-1) = (a*c-|b|^2)/|b|, the
                        // determinant divided by |b|. Example: a=2, c=3, b=1 gives ct=2, cd=3,
                        // p=5, inverse diagonal 3/5 and 2/5, off-diagonal -1/5.
                        p = Operations<A>.Multiply.Invoke(cak, Operations<A>.Subtract.Invoke(Operations<A>.Multiply.Invoke(ct, cd), Operations<A>.One));
                        a[k, k] = new Complex<A>(Operations<A>.Divide.Invoke(cd, p));
                        a[k + 1, k + 1] = new Complex<A>(Operations<A>.Divide.Invoke(ct, p));
                        a[k, k + 1] = Operations<Complex<A>>.Negate.Invoke(Operations<Complex<A>>.Divide.Invoke(temp, new Complex<A>(p)));
                        if (k + 1 > 1)
                        {
                            // Compute columns k and k+1 of the inverse.
                            CoreImplementations<A>.Blas.Copy(k, a.Column(k), work);
                            CoreImplementations<A>.Blas.HermitianMultiplyAndAddInPlace(triangle, k,
                                -Complex<A>.One, a, work,
                                Complex<A>.Zero, a.Column(k));

                            a[k, k] = Operations<Complex<A>>.Subtract.Invoke(a[k, k],
                                CoreImplementations<A>.Blas.ConjugateDotProduct(k, work, a.Column(k)).Re);

                            // This uses column k after it has been updated but column k+1 before
                            // its own update; moving the update of column k+1 above this line
                            // would change the result.
                            a[k, k + 1] = Operations<Complex<A>>.Subtract.Invoke(a[k, k + 1],
                                CoreImplementations<A>.Blas.ConjugateDotProduct(k, a.Column(k), a.Column(k + 1)));

                            // work is reused here, so the first column's diagonal correction must
                            // be finished before this copy.
                            CoreImplementations<A>.Blas.Copy(k, a.Column(k + 1), work);
                            CoreImplementations<A>.Blas.HermitianMultiplyAndAddInPlace(triangle, k,
                                -Complex<A>.One, a, work,
                                Complex<A>.Zero, a.Column(k + 1));

                            a[k + 1, k + 1] = Operations<Complex<A>>.Subtract.Invoke(a[k + 1, k + 1],
                                CoreImplementations<A>.Blas.ConjugateDotProduct(k, work, a.Column(k + 1)).Re);
                        }
                        kstep = 2;
                    }

                    // A negative pivot marks a 2x2 block; its absolute value, shifted to a zero
                    // base, is the row swapped with k. Both entries of a 2x2 block carry the same
                    // pivot, so reading ipiv[k] covers the pair.
                    kp = System.Math.Abs(ipiv[k]) - 1;
                    if (kp != k)
                    {
                        // Interchange rows and columns k and kp in the leading submatrix a(1:k+1,1:k+1)
                        CoreImplementations<A>.Blas.Swap(kp, a.Column(k), a.Column(kp));
                        // Only the strip between kp and k is swapped element by element with
                        // conjugation, because the matching entries sit in a row on one side and a
                        // column on the other of the stored triangle.
                        for (i = kp + 1; i < k; i++)
                        {
                            temp = Complex<A>.Conjugate(a[i, k]);
                            a[i, k] = Complex<A>.Conjugate(a[kp, i]);
                            a[kp, i] = temp;
                        }
                        // The (kp,k) entry stays in place under the swap but moves across the
                        // diagonal, so only its conjugate is needed.
                        a[kp, k] = Complex<A>.Conjugate(a[kp, k]);
                        temp = a[k, k];
                        a[k, k] = a[kp, kp];
                        a[kp, kp] = temp;
                        if (kstep == 2)
                        {
                            temp = a[k, k + 1];
                            a[k, k + 1] = a[kp, k + 1];
                            a[kp, k + 1] = temp;
                        }
                    }
                    k += kstep;
                }
            }
            else
            {
                // Compute inv(A) from the factorization A = L*D*L'.
                // K is the main loop index, decreasing from n to 1 in steps of 1 or 2, depending upon the size
                // of the diagonal blocks.
                k = n - 1;
                // The lower form walks from the bottom-right up, needing the inverted trailing
                // block of order n-k-1 below each step.
                while (k >= 0)
                {
                    if (ipiv[k] > 0)
                    {
                        // 1 x 1 diagonal block.
                        // Invert the diagonal block.
                        a[k, k] = new Complex<A>(Operations<A>.Divide.Invoke(Operations<A>.One, a[k, k].Re));

                        // Compute column k of the inverse.
                        if (k + 1 < n)
                        {
                            CoreImplementations<A>.Blas.Copy(n - k - 1, a.ColumnFrom(k + 1, k), work);
                            CoreImplementations<A>.Blas.HermitianMultiplyAndAddInPlace(triangle, n - k - 1, -Complex<A>.One, a.From(k + 1, k + 1),
                                work, Complex<A>.Zero, a.ColumnFrom(k + 1, k));
                            a[k, k] = Operations<Complex<A>>.Subtract.Invoke(a[k, k],
                                CoreImplementations<A>.Blas.ConjugateDotProduct(n - k - 1, work, a.ColumnFrom(k + 1, k)).Re);
                        }
                        kstep = 1;

                    }
                    else
                    {
                        // 2 x 2 diagonal block
                        // Invert the diagonal block.
                        cak = Complex<A>.Abs(a[k, k - 1]);
                        // In the lower form the 2x2 block occupies rows k-1 and k, so k-1 plays
                        // the role that k plays in the upper form.
                        ct = Operations<A>.Divide.Invoke(a[k - 1, k - 1].Re, cak);
                        cd = Operations<A>.Divide.Invoke(a[k, k].Re, cak);
                        temp = Operations<Complex<A>>.Divide.Invoke(a[k, k - 1], new Complex<A>(cak));
                        p = Operations<A>.Multiply.Invoke(cak, Operations<A>.Subtract.Invoke(Operations<A>.Multiply.Invoke(ct, cd), Operations<A>.One));
                        a[k - 1, k - 1] = new Complex<A>(Operations<A>.Divide.Invoke(cd, p));
                        a[k, k] = new Complex<A>(Operations<A>.Divide.Invoke(ct, p));
                        a[k, k - 1] = Operations<Complex<A>>.Negate.Invoke(Operations<Complex<A>>.Divide.Invoke(temp, new Complex<A>(p)));

                        if (k + 1 < n)
                        {
                            // Compute columns k and k+1 of the inverse.
                            CoreImplementations<A>.Blas.Copy(n - k - 1, a.ColumnFrom(k + 1, k), work);
                            CoreImplementations<A>.Blas.HermitianMultiplyAndAddInPlace(triangle, n - k - 1, -Complex<A>.One, a.From(k + 1, k + 1),
                                work, Complex<A>.Zero, a.ColumnFrom(k + 1, k));
                            a[k, k] = Operations<Complex<A>>.Subtract.Invoke(a[k, k], CoreImplementations<A>.Blas.ConjugateDotProduct(n - k - 1,
                                work, a.ColumnFrom(k + 1, k)).Re);
                            // Column k has been updated here while column k-1 has not, matching
                            // the ordering rule of the upper form.
                            a[k, k - 1] = Operations<Complex<A>>.Subtract.Invoke(a[k, k - 1],
                                CoreImplementations<A>.Blas.ConjugateDotProduct(n - k - 1, a.ColumnFrom(k + 1, k), a.ColumnFrom(k + 1, k - 1)));
                            CoreImplementations<A>.Blas.Copy(n - k - 1, a.ColumnFrom(k + 1, k - 1), work);
                            CoreImplementations<A>.Blas.HermitianMultiplyAndAddInPlace(triangle, n - k - 1, -Complex<A>.One,
                                a.From(k + 1, k + 1), work, Complex<A>.Zero, a.ColumnFrom(k + 1, k - 1));
                            a[k - 1, k - 1] = Operations<Complex<A>>.Subtract.Invoke(a[k - 1, k - 1],
                                CoreImplementations<A>.Blas.ConjugateDotProduct(n - k - 1, work, a.ColumnFrom(k + 1, k - 1)).Re);
                        }
                        kstep = 2;
                    }
                    kp = System.Math.Abs(ipiv[k]) - 1;
                    if (kp != k)
                    {
                        // Interchange rows and columns k and kp in the trailing submatrix a[k-1:n, k-1:n]
                        if (kp + 1 < n)
                            CoreImplementations<A>.Blas.Swap(n - kp - 1, a.ColumnFrom(kp + 1, k), a.ColumnFrom(kp + 1, kp));
                        // Entries strictly between k and kp cross the diagonal when swapped, so
                        // they are conjugated one by one.
                        for (i = k + 1; i < kp; i++)
                        {
                            temp = Complex<A>.Conjugate(a[i, k]);
                            a[i, k] = Complex<A>.Conjugate(a[kp, i]);
                            a[kp, i] = temp;
                        }
                        a[kp, k] = Complex<A>.Conjugate(a[kp, k]);
                        temp = a[k, k];
                        a[k, k] = a[kp, kp];
                        a[kp, kp] = temp;
                        if (kstep == 2)
                        {
                            temp = a[k, k - 1];
                            a[k, k - 1] = a[kp, k - 1];
                            a[kp, k - 1] = temp;
                        }
                    }
                    // For a 2x2 block this skips k-1, which was handled together with k.
                    k -= kstep;
                }
            }
        }

        /// <summary>
        /// Estimates the reciprocal of the condition number of a complex Hermitian matrix A using the
        /// factorization A = U*D*U' or A = L*D*L' computed by ZHETRF.
        /// </summary>
        /// <param name="triangle">Specifies whether the upper or lower triangular part
        /// of the matrix A is to be referenced.</param>
        /// <param name="n">Specifies the order of the matrix A.</param>
        /// <param name="a">Dimension (N, N). The block diagonal matrix D and the multipliers
        /// used to obtain the factor U or L as computed by ZHETRF.</param>
        /// <param name="ipiv">Dimension (N). Contains details of the interchanges and the block structure
        /// of D as determined by ZHETRF.</param>
        /// <param name="anorm">The 1-norm of the original matrix A.</param>
        /// <param name="rcond">The reciprocal of the 1-norm condition number of A.</param>
        /// <param name="work">Dimension (2*N).</param>
        /// <param name="info">= 0:  successful exit.</param>
        /// <remarks>Reference: http://www.netlib.org/lapack/lapack-3.1.1/SRC/zhecon.f</remarks>
        public static void Hecon(MatrixTriangle triangle, int n,
            Array2D<Complex<A>> a, Array1D<int> ipiv, A anorm, out A rcond, Array1D<Complex<A>> work, out int info)
        {
            rcond = Operations<A>.Zero;
            info = 0;
            bool upper;
            int i, kase;
            A ainvnm = Operations<A>.Zero;
            var isave = new Array1D<int>(3);
            int lda = a.LeadingDimension;

            info = 0;
            upper = triangle == MatrixTriangle.Upper;
            if (!upper && triangle != MatrixTriangle.Lower)
                info = -1;
            else if (n < 0)
                info = -2;
            else if (lda < System.Math.Max(1, n))
                info = -4;
            else if (Operations<A>.LessThan.Invoke(anorm, Operations<A>.Zero))
                info = -6;

            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZHECON", -info);
                return;
            }
            // Quick return if possible
            rcond = Operations<A>.Zero;
            // An empty matrix counts as perfectly conditioned, so rcond is set to 1.
            if (n == 0)
            {
                rcond = Operations<A>.One;
                return;
            }
            // A zero norm returns with rcond still 0 and info 0, which reads as singular rather
            // than as an argument error.
            if (Operations<A>.LessThanOrEqual.Invoke(anorm, Operations<A>.Zero))
                return;
            if (upper)
            {
                // Check that the diagonal matrix D is nonsingular.
                for (i = n - 1; i >= 0; i--)
                {
                    // A zero 1x1 pivot means the matrix is exactly singular, so rcond stays 0 and
                    // info stays 0.
                    if ((ipiv[i] > 0) && (a[i, i] == Complex<A>.Zero))
                        return;
                }
            }
            else
            {
                // Check that the diagonal matrix D is nonsingular.
                for (i = 0; i < n; i++)
                {
                    if ((ipiv[i] > 0) && (a[i, i] == Complex<A>.Zero))
                        return;
                }
            }

            // Estimate the 1-norm of the inverse.
            kase = 0;
            // This is reverse communication: the estimator fills work[0..n) with a vector and sets
            // kase, the solve overwrites it in place, and the loop repeats until kase is 0. The
            // second half of work is kept by the estimator across calls, so both halves must stay
            // untouched.
            while (true)
            {
                GenericLapackRoutines<A>.O(n, work.From(n), work, ref ainvnm, ref kase, isave);
                if (kase == 0)
                    break;
                // Multiply by inv(L*D*L') or inv(U*D*U').
                GenericLapackRoutines<A>.Hetrs(triangle, n, 1, a, ipiv, work.AsArray2DFrom(0, n), out info);
            }

            // Compute the estimate of the reciprocal condition number.
            if (Operations<A>.NotEqualTo.Invoke(ainvnm, Operations<A>.Zero))
                rcond = Operations<A>.Divide.Invoke(Operations<A>.Divide.Invoke(Operations<A>.One, ainvnm), anorm);
        }

        /// <summary>
        /// Reduces a Hermitian matrix to tridiagonal form: Q' * A * Q = T.
        /// </summary>
        /// <param name="triangle">Specifies whether the upper or lower triangular part
        /// of the matrix A is to be referenced.</param>
        /// <param name="n">Specifies the order of the matrix A.</param>
        /// <param name="a">Dimension (LDA,N).On entry, the Hermitian matrix A. If UPLO = 'U', the
        /// leading n-by-n upper triangular part of A contains the upper
        /// triangular part of the matrix A, and the strictly lower
        /// triangular part of A is not referenced.  If UPLO = 'L', the
        /// leading n-by-n lower triangular part of A contains the lower
        /// triangular part of the matrix A, and the strictly upper
        /// triangular part of A is not referenced.
        /// On exit, if UPLO = 'U', the diagonal and first superdiagonal
        /// of A are overwritten by the corresponding elements of the
        /// tridiagonal matrix T, and the elements above the first
        /// superdiagonal, with the array TAU, represent the unitary
        /// matrix Q as a product of elementary reflectors; if UPLO is L',
        /// the diagonal and first subdiagonal of A are over-written by
        /// the corresponding elements of the tridiagonal matrix T, and
        /// the elements below the first subdiagonal, with the array TAU,
        /// represent the unitary matrix Q as a product of elementary
        /// reflectors.</param>
        /// <param name="d">Dimension (N). The diagonal elements of the tridiagonal matrix
        /// T: D(i) = A(i,i)</param>
        /// <param name="e">Dimension (N-1).  The off-diagonal elements of the tridiagonal matrix T.
        /// </param>
        /// <param name="tau">Dimension (N-1). The scalar factors of the elementary reflectors.</param>
        /// <param name="info">= 0:  successful exit.
        ///         &lt; 0:  if INFO = -i, the i-th argument had an illegal value.</param>
        /// <remarks>Reference: http://www.netlib.org/lapack/single/zhetd2.f</remarks>
        public static void O(MatrixTriangle triangle, int n, Array2D<Complex<A>> a,
            Array1D<A> d, Array1D<A> e, Array1D<Complex<A>> tau, out int info)
        {
            info = 0;
            var upper = triangle == MatrixTriangle.Upper;
            int i;
            Complex<A> alpha, taui;

            info = 0;
            if (!upper && triangle != MatrixTriangle.Lower)
                info = -1;
            else if (n < 0)
                info = -2;
            else if (a.LeadingDimension < System.Math.Max(1, n))
                info = -4;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZHETD2", -info);
                return;
            }
            // Quick return if possible
            if (n <= 0)
                return;
            if (upper)
            {
                // Reduce the upper triangle of A
                a[n - 1, n - 1] = new Complex<A>(a[n - 1, n - 1].Re);
                for (i = n - 2; i >= 0; i--)
                {
                    // Generate elementary reflector H(i) = I - tau * v * v' to annihilate a(1:i-1,i+1)
                    alpha = a[i, i + 1];
                    // The reflector acts on the first i+1 entries of column i+1. On return alpha
                    // holds the real value that becomes the superdiagonal entry, and the reflector
                    // vector overwrites the column.
                    GenericLapackRoutines<A>.V(i + 1, ref alpha, a.Column(i + 1), out taui);
                    e[i] = alpha.Re;
                    if (taui != Complex<A>.Zero)
                    {
                        // Apply H(i) from both sides to A(1:i,1:i)
                        a[i, i + 1] = Complex<A>.One;
                        // Compute  X := tau * A * conjg(v) storing x in TAU(1:i)
                        CoreImplementations<A>.Blas.HermitianMultiplyAndAddInPlace(triangle, i + 1, taui, a, a.Column(i + 1),
                            Complex<A>.Zero, tau);
                        // Compute  W := x - 1/2 * tau * (x'*v) * v
                        alpha = Operations<Complex<A>>.Negate.Invoke(Operations<Complex<A>>.Multiply.Invoke(
                            Operations<Complex<A>>.Multiply.Invoke(new Complex<A>(Operations<A>.FromDouble.Invoke(0.5), Operations<A>.Zero), taui),
                            CoreImplementations<A>.Blas.ConjugateDotProduct(i + 1, tau, a.Column(i + 1))));
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(i + 1, alpha, a.Column(i + 1), tau);
                        // Apply the transformation as a rank-2 update:  A := A - v * w' - w * v'
                        CoreImplementations<A>.Blas.HermitianRankUpdate(triangle, i + 1, -Complex<A>.One, a.Column(i + 1),
                            tau, a);
                    }
                    else
                        a[i, i] = new Complex<A>(a[i, i].Re);
                    a[i, i + 1] = new Complex<A>(e[i]);
                    // d[i+1] is read after the update, by which point that entry is final.
                    d[i + 1] = a[i + 1, i + 1].Re;
                    tau[i] = taui;
                }
                // The first diagonal entry is final only after every reflector has been applied.
                d[0] = a[0, 0].Re;
            }
            else
            {
                // Reduce the lower triangle of A
                a[0, 0] = new Complex<A>(a[0, 0].Re);
                for (i = 0; i <= n - 2; i++)
                {
                    // Generate elementary reflector H(i) = I - tau * v * v'  to annihilate A(i+2:n,i)
                    alpha = a[i + 1, i];
                    // The reflector vector begins two rows below the diagonal; the Min keeps the
                    // start index in range when i is the last step, where the vector is empty.
                    GenericLapackRoutines<A>.V(n - i - 1, ref alpha,
                        a.ColumnFrom(System.Math.Min(i + 3, n) - 1, i), out taui);
                    e[i] = alpha.Re;
                    if (taui != Complex<A>.Zero)
                    {
                        // Apply H(i) from both sides to A(i+1:n,i+1:n)
                        a[i + 1, i] = Complex<A>.One;
                        // Compute  x := tau * A * conjg(v) storing y in TAU(i:n-1)
                        CoreImplementations<A>.Blas.HermitianMultiplyAndAddInPlace(triangle, n - i - 1, taui, a.From(i + 1, i + 1),
                            a.ColumnFrom(i + 1, i), Complex<A>.Zero, tau.From(i));
                        // Compute  w := x - 1/2 * tau * (x'*v) * v
                        alpha = Operations<Complex<A>>.Negate.Invoke(Operations<Complex<A>>.Multiply.Invoke(
                            Operations<Complex<A>>.Multiply.Invoke(new Complex<A>(Operations<A>.FromDouble.Invoke(0.5), Operations<A>.Zero), taui),
                            CoreImplementations<A>.Blas.ConjugateDotProduct(n - i - 1, tau.From(i), a.ColumnFrom(i + 1, i))));
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(n - i - 1, alpha, a.ColumnFrom(i + 1, i), tau.From(i));
                        // Apply the transformation as a rank-2 update: A := A - v * w' - w * v'
                        CoreImplementations<A>.Blas.HermitianRankUpdate(triangle, n - i - 1, -Complex<A>.One, a.ColumnFrom(i + 1, i), tau.From(i), a.From(i + 1, i + 1));
                    }
                    else
                        a[i + 1, i + 1] = new Complex<A>(a[i + 1, i + 1].Re);
                    a[i + 1, i] = new Complex<A>(e[i]);
                    // d[i] is final here because later reflectors act only on rows and columns
                    // after i.
                    d[i] = a[i, i].Re;
                    tau[i] = taui;
                }
                d[n - 1] = a[n - 1, n - 1].Re;
            }
        }
    }
}
