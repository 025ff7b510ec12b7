/*
 * Runs the real double-precision dense and band LAPACK operations (LU, QR, triangular, Cholesky,
 * SVD, symmetric and general eigenvalue problems) either through the coreOperations provider or
 * through the managed LapackRoutines. Most methods first form a size measure from the dimensions
 * and hand the call to coreOperations only when that field is non-null and the measure exceeds
 * threshold.Limit. Otherwise they size any workspace themselves and call the matching
 * LapackRoutines method. Workspace comes from an Ilaenv block size, from a fixed multiple of n, or
 * from a query call that is then repeated with the returned length. Results come back in the
 * caller's arrays and in info.
 */
using System;
using IntVector = Extreme.Collections.Array1D<int>;
using RealMatrix = Extreme.Collections.Array2D<double>;
using RealVector = Extreme.Collections.Array1D<double>;

namespace Extreme.Mathematics.LinearAlgebra.Implementation
{
    public sealed partial class ManagedLapack
    {
        #region LU decomposition

        /// <summary>
        /// Delegates when a core provider is set and the element count m*n exceeds the threshold;
        /// the product is in int arithmetic and can overflow for very large matrices.
        /// </summary>
        public override void LUDecompose(
            int m, int n, RealMatrix a, IntVector ipiv, out int info)
        {
            // The negated test delegates only when a provider exists and the measure exceeds the
            // limit. A null provider short-circuits the test, so the limit is never read in that
            // case.
            if (!(coreOperations == null || m * n <= threshold.Limit))
                coreOperations.LUDecompose(m, n, a, ipiv, out info);
            else
                LapackRoutines.Dgetrf(m, n, a, ipiv, out info);
        }

        /// <summary>
        /// Solves using factors from LUDecompose: a and ipiv must hold that earlier output, and b
        /// is overwritten with the solution.
        /// </summary>
        public override void LUSolve(
            TransposeOperation trans, int n, int nrhs, RealMatrix a, IntVector ipiv, RealMatrix b, out int info)
        {
            // The size measure is n*n, taken from the coefficient matrix alone without nrhs.
            if (!(coreOperations == null || n * n <= threshold.Limit))
                coreOperations.LUSolve(trans, n, nrhs, a, ipiv, b, out info);
            else
                LapackRoutines.Dgetrs(trans, n, nrhs, a, ipiv, b, out info);
        }

        /// <summary>
        /// Takes the LU factors and pivots from LUDecompose and overwrites a with the inverse of
        /// the original matrix.
        /// </summary>
        public override void LUInvert(int n, RealMatrix a, IntVector ipiv, out int info)
        {
            // Inversion compares n itself, not an element count, with the limit, so it is handed
            // over at smaller sizes than LU decomposition.
            if (!(coreOperations == null || n <= threshold.Limit))
                coreOperations.LUInvert(n, a, ipiv, out info);
            else
            {
                // Ilaenv with ispec 1 returns the preferred block size for DGETRI at order n. The
                // -1 arguments fill dimensions this routine does not use.
                int nb = LapackRoutines.Ilaenv(1, "DGETRI", " ", n, -1, -1, -1);
                // Workspace is one block of columns per row, for example n = 100 and nb = 64 gives
                // 6400 reals.
                int lwork = n * nb;
                RealVector work = new RealVector(lwork);

                // As in LAPACK, a positive info reports an exactly zero diagonal entry of U, so
                // the matrix could not be inverted.
                LapackRoutines.Dgetri(n, a, ipiv, work, lwork, out info);
            }
        }

        /// <summary>
        /// The real condition estimate always runs managed, with 4n reals and n integers of
        /// workspace.
        /// </summary>
        public override void LUEstimateCondition(
            MatrixNorm norm, int n, RealMatrix a, double anorm, out double rcond, out int info)
        {
            RealVector work = new RealVector(4 * n);
            IntVector iwork = new IntVector(n);

            // anorm must be the norm of the original matrix in the same norm kind as norm, while a
            // holds its LU factors. rcond receives the reciprocal condition estimate.
            LapackRoutines.Dgecon(norm, n, a, anorm, out rcond, work, iwork, out info);
        }
        #endregion

        #region QR decomposition
        public override void QRDecompose(
            int m, int n, RealMatrix a, RealVector tau, out int info)
        {
            if (!(coreOperations == null || m * n <= threshold.Limit))
                coreOperations.QRDecompose(m, n, a, tau, out info);
            else
            {
                // The block size for DGEQRF depends on both m and n.
                int nb = LapackRoutines.Ilaenv(1,
                    "DGEQRF", " ", m, n, -1, -1);
                // For example, n = 8 and nb = 32 gives 256 reals of workspace.
                int lwork = n * nb;
                RealVector work = new RealVector(lwork);

                // R is left in the upper triangle of a, and the Householder reflectors are left
                // below it with their scalars in tau. This is the form QROrthogonalMultiply
                // consumes.
                LapackRoutines.Dgeqrf(m, n, a, tau, work, lwork, out info);
            }
        }

        public override void QRDecompose(int m, int n, RealMatrix a, IntVector jpvt, RealVector tau,
            out int info)
        {
            if (!(coreOperations == null || m * n <= threshold.Limit))
            {
                // Returning here keeps the managed workspace from being allocated when the
                // provider handles the call.
                coreOperations.QRDecompose(m, n, a, jpvt, tau, out info);
                return;
            }

            // With k == 0 there is nothing to factor, so the pivoted QR gets a one-element
            // workspace and skips the block size query.
            int k = Math.Min(m, n);
            int lwork;
            if (k == 0)
                lwork = 1;
            else
            {
                // The block size is read from the DGEQRF entry and reused for the pivoted routine.
                int nb = LapackRoutines.Ilaenv(1,
                    "DGEQRF", " ", m, n, -1, -1);

                // The pivoted QR workspace is 2n plus (n + 1) blocks; for example, n = 10 and nb =
                // 32 gives 20 + 352 = 372.
                lwork = 2 * n + (n + 1) * nb;
            }
            RealVector work = new RealVector(lwork);

            // jpvt records the column permutation chosen by the pivoting, alongside the factors in
            // a and tau.
            LapackRoutines.Dgeqp3(m, n, a, jpvt, tau, work, lwork, out info);
        }

        public override void QROrthogonalMultiply(MatrixOperationSide side,
            TransposeOperation trans, int m, int n, int k, RealMatrix a, RealVector tau, RealMatrix c, out int info)
        {
            // Like the complex multiply, the real version applies Q without any core provider
            // delegation.
            Boolean left = side == MatrixOperationSide.Left;

            // The options string joins the side and transpose characters, and the block size is
            // capped at 64 so the workspace stays bounded.
            int nb = Math.Min(64, LapackRoutines.Ilaenv(1, "DORMQR",
                ToLapackChar(side).ToString() + ToLapackChar(trans).ToString(), m, n, k, -1));
            // Applying Q from the left mixes the rows of C, so the work width is C's column count
            // n; from the right it is m.
            int nw = left ? n : m;
            // Max with 1 keeps the workspace non-empty when C has no rows or columns.
            nw = Math.Max(1, nw);
            // For example, n = 10 columns on the left side with nb = 64 gives 640 reals.
            int lwork = nw * nb;

            RealVector work = new RealVector(lwork);


            // c is overwritten with Q or its transpose applied on the chosen side, where Q is
            // built from k reflectors stored in a and tau.
            LapackRoutines.DORMQR(side, trans, m, n, k, a, tau, c, work, lwork, out info);
        }
        #endregion

        #region Matrix triangular systems

        /// <summary>
        /// Dtrtri inverts the triangle in place, and a positive info marks a zero diagonal entry.
        /// </summary>
        public override void TriangularInvert(
            MatrixTriangle storageTriangle, MatrixDiagonal diag, int n, RealMatrix a, out int info)
        {
            // The (long) cast makes n*n*n a 64-bit product, so the cubic cost measure does not
            // overflow int for large n.
            if (!(Object.ReferenceEquals(coreOperations, null) || n * (long)n * n <= threshold.Limit))
            {
                coreOperations.TriangularInvert(storageTriangle, diag, n, a, out info);
            }
            else
                LapackRoutines.Dtrtri(storageTriangle, diag, n, a, out info);
        }

        public override void TriangularSolve(
            MatrixTriangle storageTriangle, TransposeOperation trans, MatrixDiagonal diag,
            int n, int nrhs, RealMatrix a, RealMatrix b, out int info)
        {
            // Solve cost grows with n squared times the number of right-hand sides.
            if (!(Object.ReferenceEquals(coreOperations, null) || n * (long)n * nrhs <= threshold.Limit))
            {
                coreOperations.TriangularSolve(storageTriangle, trans, diag, n, nrhs, a, b, out info);
            }
            else
                LapackRoutines.Dtrtrs(storageTriangle, trans, diag, n, nrhs, a, b, out info);
        }

        public override void TriangularEstimateCondition(
            MatrixNorm norm, MatrixTriangle storageTriangle, MatrixDiagonal diag,
            int n, RealMatrix a, out double rcond, out int info)
        {
            // The estimator's cost is quadratic, so the measure is n squared, again in 64-bit
            // arithmetic.
            if (!(Object.ReferenceEquals(coreOperations, null) || n * (long)n <= threshold.Limit))
            {
                coreOperations.TriangularEstimateCondition(norm, storageTriangle, diag, n, a,
                    out rcond, out info);
            }
            else
            {
                // 3n reals and n integers, for example 18 and 6 when n = 6.
                RealVector work = new RealVector(3 * n);
                IntVector iwork = new IntVector(n);

                // No anorm is passed; the triangular estimator computes the norm of a itself.
                LapackRoutines.Dtrcon(norm, storageTriangle, diag, n, a,
                    out rcond, work, iwork, out info);
            }
        }
        #endregion

        #region Cholesky operations

        public override void CholeskyEstimateCondition(
            MatrixTriangle storageTriangle, int n, RealMatrix a, double anorm, out double rcond, out int info)
        {
            // Like the triangular estimate, this uses the quadratic measure n*n.
            if (!(Object.ReferenceEquals(coreOperations, null) || n * (long)n <= threshold.Limit))
            {
                coreOperations.CholeskyEstimateCondition(storageTriangle, n, a, anorm, out rcond, out info);
            }
            else
            {
                RealVector work = new RealVector(3 * n);
                IntVector iwork = new IntVector(n);

                // a holds the Cholesky factor, and anorm must be the norm of the original
                // symmetric matrix.
                LapackRoutines.Dpocon(storageTriangle, n, a, anorm, out rcond, work, iwork, out info);
            }
        }

        public override void CholeskyDecompose(
            MatrixTriangle storageTriangle, int n, RealMatrix a, out int info)
        {
            // An empty matrix succeeds at once, before the threshold check or any routine is
            // called.
            if (n == 0)
            {
                info = 0;
                return;
            }
            // Factorization is cubic in n, so it uses the same n*n*n measure as triangular
            // inversion.
            if (!(Object.ReferenceEquals(coreOperations, null) || n * (long)n * n <= threshold.Limit))
            {
                coreOperations.CholeskyDecompose(storageTriangle, n, a, out info);
            }
            else
            {
                // A positive info means a leading minor is not positive definite and the
                // factorization stopped.
                LapackRoutines.Dpotrf(storageTriangle, n, a, out info);
            }
        }

        /// <summary>
        /// Expects the Cholesky factor from CholeskyDecompose in a and replaces it with the inverse
        /// in the same triangle.
        /// </summary>
        public override void CholeskyInvert(
            MatrixTriangle storageTriangle, int n, RealMatrix a, out int info)
        {
            if (!(Object.ReferenceEquals(coreOperations, null) || n * (long)n * n <= threshold.Limit))
            {
                coreOperations.CholeskyInvert(storageTriangle, n, a, out info);
            }
            else
                LapackRoutines.Dpotri(storageTriangle, n, a, out info);
        }

        public override void CholeskySolve(
            MatrixTriangle storageTriangle, int n, int nrhs, RealMatrix a, RealMatrix b, out int info)
        {
            // b is overwritten with the solution, using the factor in a.
            if (!(Object.ReferenceEquals(coreOperations, null) || n * (long)n * nrhs <= threshold.Limit))
            {
                coreOperations.CholeskySolve(storageTriangle, n, nrhs, a, b, out info);
            }
            else
                LapackRoutines.Dpotrs(storageTriangle, n, nrhs, a, b, out info);
        }
        #endregion

        #region Singular value decomposition

        public override void SingularValueDecompose(
            Char jobz, int m, int n, RealMatrix a, RealVector s, RealMatrix u, RealMatrix vt, out int info)
        {
            // The SVD measure is weighted by 10, so it is handed over at a tenth of the m*n size
            // used for QR.
            if (!(Object.ReferenceEquals(coreOperations, null) || 10L * m * n <= threshold.Limit))
            {
                coreOperations.SingularValueDecompose(jobz, m, n, a, s, u, vt, out info);
            }
            else
            {
                // dgesdd needs 8 * min(m, n) integer workspace whether or not vectors are
                // computed.
                IntVector iwork = new IntVector(8 * Math.Min(m, n));

                // This buffer only receives the optimal workspace length from the first call.
                RealVector query = new RealVector(1);
                int lwork = -1;
                // Workspace query: lwork -1 returns the optimal length in query[0] without
                // computing.
                LapackRoutines.Dgesdd(jobz, m, n, a, s, u, vt, query, -1, iwork, out info);
                // The length comes back as a double and is truncated to int, for example 1234.0
                // becomes 1234.
                lwork = (int)query[0];

                query = new RealVector(lwork);
                // The second call does the actual decomposition, with the workspace length taken
                // from the query. s receives the singular values, u and vt receive the vectors
                // requested by jobz, and a's contents are overwritten.
                LapackRoutines.Dgesdd(jobz, m, n, a, s, u, vt, query, lwork, iwork, out info);
            }
        }
        #endregion

        #region Matrix band operations

        /// <summary>
        /// As in LAPACK band LU, ab must leave kl extra rows above the band to hold the fill-in
        /// from row interchanges.
        /// </summary>
        public override void BandLUDecompose(int m, int n, int kl, int ku, RealMatrix ab,
           IntVector ipiv, out int info)
        {
            // The band cost measure uses the total bandwidth kl + ku in place of a full dimension.
            if (!(Object.ReferenceEquals(coreOperations, null) || m * (long)n * (kl + ku) <= threshold.Limit))
            {
                coreOperations.BandLUDecompose(m, n, kl, ku, ab, ipiv, out info);
            }
            else
            LapackRoutines.Dgbtrf(m, n, kl, ku, ab, ipiv, out info);
        }

        public override void BandLUSolve(TransposeOperation trans, int n, int kl, int ku,
            int nrhs, RealMatrix ab, IntVector ipiv, RealMatrix b, out int info)
        {
            // The solve measure replaces the second dimension with nrhs; for example, n = 1000,
            // nrhs = 2, kl = ku = 3 gives 12000.
            if (!(Object.ReferenceEquals(coreOperations, null) || n * (long)nrhs * (kl + ku) <= threshold.Limit))
            {
                coreOperations.BandLUSolve(trans, n, kl, ku, nrhs, ab, ipiv, b, out info);
            }
            else
                LapackRoutines.Dgbtrs(trans, n, kl, ku, nrhs, ab, ipiv, b, out info);
        }

        public override void BandLUEstimateCondition(MatrixNorm norm, int n, int kl, int ku,
            RealMatrix ab, IntVector ipiv, double anorm, out double rcond, out int info)
        {
            // The condition estimate uses the linear measure n times the bandwidth.
            if (!(Object.ReferenceEquals(coreOperations, null) || n * (long)(kl + ku) <= threshold.Limit))
            {
                coreOperations.BandLUEstimateCondition(norm, n, kl, ku, ab, ipiv, anorm,
                    out rcond, out info);
            }
            else
            {
                // 4n reals and n integers, matching the dense LU estimator.
                RealVector work = new RealVector(4 * n);
                IntVector iwork = new IntVector(n);

                // ab and ipiv must come from BandLUDecompose, and anorm must be the norm of the
                // original band matrix.
                LapackRoutines.Dgbcon(norm, n, kl, ku, ab, ipiv, anorm,
                    out rcond, work, iwork, out info);
            }
        }

        /// <summary>
        /// The measure is n * nrhs * kd; with kd = 0 it is always 0, so a diagonal system never
        /// delegates.
        /// </summary>
        public override void BandTriangularSolve(MatrixTriangle storageTriangle,
            TransposeOperation trans, MatrixDiagonal diag,
            int n, int kd, int nrhs, RealMatrix ab, RealMatrix b, out int info)
        {
            if (!(Object.ReferenceEquals(coreOperations, null) ||
                n * (long)nrhs * kd <= threshold.Limit))
            {
                coreOperations.BandTriangularSolve(
                    storageTriangle, trans, diag, n, kd, nrhs, ab, b, out info);
            }
            else
                LapackRoutines.Dtbtrs(storageTriangle, trans, diag, n, kd, nrhs, ab, b, out info);
        }
        #endregion

        #region Band Cholesky operations

        public override void BandCholeskyDecompose(
            MatrixTriangle storageTriangle, int n, int kd, RealMatrix ab, out int info)
        {
            // Unlike the band solve, this measure squares n and scales it by kd.
            if (!(Object.ReferenceEquals(coreOperations, null) || n * (long)n * kd <= threshold.Limit))
            {
                coreOperations.BandCholeskyDecompose(storageTriangle, n, kd, ab, out info);
            }
            else
                LapackRoutines.Dpbtrf(storageTriangle, n, kd, ab, out info);
        }

        public override void BandCholeskySolve(
            MatrixTriangle storageTriangle, int n, int kd, int nrhs, RealMatrix ab, RealMatrix b, out int info)
        {
            // b is overwritten with the solution computed from the factor in ab.
            if (!(Object.ReferenceEquals(coreOperations, null) || n * (long)nrhs * kd <= threshold.Limit))
            {
                coreOperations.BandCholeskySolve(storageTriangle, n, kd, nrhs, ab, b, out info);
            }
            else
                LapackRoutines.Dpbtrs(storageTriangle, n, kd, nrhs, ab, b, out info);
        }

        public override void BandCholeskyEstimateCondition(
            MatrixTriangle storageTriangle, int n, int kd, RealMatrix ab, double aNorm,
            out double rcond, out int info)
        {
            // Uses the same n*n*kd measure as the band Cholesky factorization.
            if (!(Object.ReferenceEquals(coreOperations, null) || n * (long)n * kd <= threshold.Limit))
            {
                coreOperations.BandCholeskyEstimateCondition(
                    storageTriangle, n, kd, ab, aNorm, out rcond, out info);
            }
            else
            {
                // 3n reals and n integers, as in the dense Cholesky estimator.
                RealVector work = new RealVector(3 * n);
                IntVector iwork = new IntVector(n);

                // ab holds the band Cholesky factor, and aNorm must be the norm of the original
                // matrix.
                LapackRoutines.Dpbcon(storageTriangle, n, kd, ab, aNorm, out rcond, work, iwork, out info);
            }
        }
        #endregion

        #region Symmetric decompositions

        /// <summary>
        /// Symmetric indefinite operations never delegate; they always run the managed routines.
        /// </summary>
        public override void SymmetricDecompose(
            MatrixTriangle storageTriangle, int n, RealMatrix a, IntVector ipiv, out int info)
        {
            // The uplo character of the stored triangle is passed as the options string for the
            // block size query.
            int nb = LapackRoutines.Ilaenv(1, "DSYTRF",
                ToLapackChar(storageTriangle).ToString(), n, -1, -1, -1);
            // For example, n = 50 and nb = 64 gives 3200 reals.
            int lwork = n * nb;
            RealVector work = new RealVector(lwork);

            // ipiv records the symmetric pivoting and whether each pivot block is 1×1 or 2×2.
            // SymmetricSolve, SymmetricInvert and SymmetricEstimateCondition need it together with
            // a.
            LapackRoutines.Dsytrf(storageTriangle, n, a, ipiv, work, lwork, out info);
        }

        public override void SymmetricSolve(
            MatrixTriangle storageTriangle, int n, int nrhs, RealMatrix a, IntVector ipiv, RealMatrix b, out int info)
        {
            // Requires a and ipiv as left by SymmetricDecompose, and overwrites b with the
            // solution.
            LapackRoutines.Dsytrs(storageTriangle, n, nrhs, a, ipiv, b, out info);
        }

        public override void SymmetricInvert(
            MatrixTriangle storageTriangle, int n, RealMatrix a, IntVector ipiv, out int info)
        {
            // The inverse routine takes a fixed n-length workspace, with no length argument.
            RealVector work = new RealVector(n);

            // The inverse replaces the factors in the stored triangle of a.
            LapackRoutines.Dsytri(storageTriangle, n, a, ipiv, work, out info);
        }

        public override void SymmetricEstimateCondition(
            MatrixTriangle storageTriangle, int n, RealMatrix a, IntVector ipiv, double anorm,
            out double rcond, out int info)
        {
            // 2n reals and n integers, for example 20 and 10 when n = 10.
            RealVector work = new RealVector(2 * n);
            IntVector iwork = new IntVector(n);

            LapackRoutines.Dsycon(storageTriangle, n, a, ipiv, anorm, out rcond, work, iwork, out info);
        }

        /// <summary>
        /// The workspace is computed directly rather than queried; for n &lt;= 1, lwork and liwork
        /// stay at 1.
        /// </summary>
        public override void SymmetricEigenvalueDecompose(char jobz, MatrixTriangle storageTriangle,
            int n, RealMatrix a, RealVector w, out int info)
        {
            // With n of 0 or 1, both workspaces keep one element.
            int liwork = 1;
            int lwork = 1;
            if (n > 1)
            {
                // 'V' requests eigenvectors; any other character sizes the workspace for
                // eigenvalues only.
                if (jobz == 'V')
                {
                    // With eigenvectors, for example n = 4, liwork = 23 and lwork = 6*4 + 2*16 + 1
                    // = 57.
                    liwork = 5 * n + 3;
                    lwork = 6 * n + 2 * n * n + 1;
                }
                else
                    lwork = 2 * n + 1;

                // The workspace is raised to hold at least 2n plus n times the DSYTRD block size
                // needed by the tridiagonal reduction.
                lwork = Math.Max(lwork, 2 * n + n * LapackRoutines.Ilaenv(1, "DSYTRD",
                            ToLapackChar(storageTriangle).ToString(), n, -1, -1, -1));
            }

            IntVector iwork = new IntVector(liwork);
            RealVector work = new RealVector(lwork);

            // w receives the eigenvalues in ascending order. When vectors are requested, a is
            // overwritten with the orthonormal eigenvectors.
            LapackRoutines.Dsyevd(jobz, storageTriangle, n, a, w,
                work, lwork, iwork, liwork, out info);
        }
        #endregion

        #region Eigenvalue decompositions

        public override void EigenvalueDecompose(Char jobvl, Char jobvr,
            int n, RealMatrix a, RealVector wr, RealVector wi, RealMatrix vl, RealMatrix vr, out int info)
        {
            // General eigenproblems use the cubic measure n*n*n in 64-bit arithmetic.
            if (!(Object.ReferenceEquals(coreOperations, null) || n * (long)n * n <= threshold.Limit))
            {
                coreOperations.EigenvalueDecompose(jobvl, jobvr, n, a, wr, wi, vl, vr,
                    out info);
            }
            else
            {
                // One-element buffer used only for the workspace size query.
                RealVector work = new RealVector(1);

                // Query optimal workspace size
                LapackRoutines.Dgeev(jobvl, jobvr, n, a, wr, wi, vl, vr, work, -1, out info);

                // Extract result
                int lwork = (int)work[0];
                // The one-element query buffer is replaced by a workspace of the returned length.
                work = new RealVector(lwork);
                // wr and wi receive the real and imaginary parts, with each complex conjugate pair
                // stored in consecutive positions. vl and vr are filled only when jobvl and jobvr
                // request them.
                LapackRoutines.Dgeev(jobvl, jobvr, n, a, wr, wi, vl, vr, work, lwork, out info);
            }
        }
        #endregion
    }
}
