/*
 * Implements the double/DoubleComplex decomposition operations by forwarding each complex-matrix
 * request to the matching Z routine in LapackRoutines. Results come back through the routine's
 * info out parameter, and no method here throws on a nonzero info. Workspace is allocated fresh on
 * every call in one of three ways: a multiple of n, n times the Ilaenv block size, or a two-pass
 * query for the SVD and eigenvalue routines. SetCoreProvider stores another provider's
 * decomposition operations in a field.
 */
using System;
using System.Reflection;
using ComplexMatrix = Extreme.Collections.Array2D<Extreme.Mathematics.DoubleComplex>;
using ComplexVector = Extreme.Collections.Array1D<Extreme.Mathematics.DoubleComplex>;
using IntVector = Extreme.Collections.Array1D<int>;
using RealVector = Extreme.Collections.Array1D<double>;

namespace Extreme.Mathematics.LinearAlgebra.Implementation
{
    /// <summary>
    /// Managed core for linear algebra operations.
    /// </summary>
    /// <remarks>
    /// This class provides managed implementations of the decomposition
    /// operations on real and complex matrices. Operations on large real
    /// matrices are passed on to the decomposition operations of a core
    /// provider when one has been set.
    /// </remarks>
    public sealed partial class ManagedLapack :
        Extreme.Mathematics.Implementation.DecompositionOperations<double, DoubleComplex>
    {
        /// <summary>
        /// Stays null until SetCoreProvider receives a non-null provider.
        /// </summary>
        private Extreme.Mathematics.Implementation.DecompositionOperations<double, DoubleComplex>
            coreOperations;

        internal ManagedLapack()
        {
        }

        #region LU decomposition

        /// <summary>
        /// Built with managedOnly false, so its Limit is the default of 100.
        /// </summary>
        private static SizeThreshold threshold = new SizeThreshold(false);

        public override void LUDecompose(
            int m, int n, ComplexMatrix a, IntVector ipiv, out int info)
        {
            // Factors a in place; ipiv receives the row pivots that LUSolve, LUInvert and
            // LUEstimateCondition later need alongside a.
            LapackRoutines.ZGETRF(m, n, a, ipiv, out info);
        }

        public override void LUSolve(
            TransposeOperation trans, int n, int nrhs, ComplexMatrix a, IntVector ipiv, ComplexMatrix b, out int info)
        {
            // a and ipiv must be the output of LUDecompose for the same n; b is overwritten with
            // the solution for its nrhs columns.
            LapackRoutines.ZGETRS(trans, n, nrhs, a, ipiv, b, out info);
        }

        public override void LUInvert(int n, ComplexMatrix a, IntVector ipiv, out int info)
        {
            // Ilaenv with ispec 1 gives the block size used to size work, e.g. a block size of 32
            // with n = 100 makes lwork 3200 elements.
            int nb = LapackRoutines.Ilaenv(1, "ZGETRI", " ", n, -1, -1, -1);
            int lwork = n * nb;
            ComplexVector work = new ComplexVector(lwork);

            LapackRoutines.ZGETRI(n, a, ipiv, work, lwork, out info);
        }

        public override void LUEstimateCondition(
            MatrixNorm norm, int n, ComplexMatrix a, double anorm, out double rcond, out int info)
        {
            // ZGECON takes 2n complex and 2n real workspace; rcond receives the reciprocal
            // condition estimate computed from the factored a and the caller's anorm.
            ComplexVector work = new ComplexVector(2 * n);
            RealVector rwork = new RealVector(2 * n);

            LapackRoutines.ZGECON(norm, n, a, anorm, out rcond, work, rwork, out info);
        }

        #endregion

        #region QR decomposition
        public override void QRDecompose(
            int m, int n, ComplexMatrix a, ComplexVector tau, out int info)
        {
            // Workspace is n times the block size, sized on the column count only.
            int nb = LapackRoutines.Ilaenv(1, "ZGEQRF", " ", m, n, -1, -1);
            int lwork = n * nb;
            ComplexVector work = new ComplexVector(lwork);

            LapackRoutines.ZGEQRF(m, n, a, tau, work, lwork, out info);
        }


        public override void QRUnitaryMultiply(MatrixOperationSide side,
            TransposeOperation trans, int m, int n, int k, ComplexMatrix a, ComplexVector tau, ComplexMatrix c, out int info)
        {
            // nw is the dimension of c crossed by the reflectors: n when applying from the left, m
            // from the right.
            int nw = (side == MatrixOperationSide.Left) ? n : m;
            // The option string joins the side and transpose letters, e.g. Left with
            // ConjugateTranspose gives "LC"; the block size is capped at 64, so m = 200, n = 10,
            // Left gives lwork of at most 640.
            int nb = Math.Min(64, LapackRoutines.Ilaenv(1, "ZUNMQR",
                ToLapackChar(side).ToString() + ToLapackChar(trans).ToString(), m, n, k, -1));
            int lwork = Math.Max(1, nw) * nb;
            ComplexVector work = new ComplexVector(lwork);

            LapackRoutines.Zunmqr(side, trans, m, n, k, a, tau, c, work, lwork, out info);
        }
        #endregion

        #region Matrix triangular systems

        public override void TriangularSolve(
            MatrixTriangle storageTriangle, TransposeOperation trans,
            MatrixDiagonal diag, int n, int nrhs, ComplexMatrix a, ComplexMatrix b, out int info)
        {
            // No workspace is needed; b is overwritten with the solution.
            LapackRoutines.Ztrtrs(storageTriangle, trans, diag, n, nrhs, a, b, out info);
        }

        public override void TriangularInvert(
            MatrixTriangle storageTriangle, MatrixDiagonal diag, int n, ComplexMatrix a, out int info)
        {
            LapackRoutines.Ztrtri(storageTriangle, diag, n, a, out info);
        }

        public override void TriangularEstimateCondition(
            MatrixNorm norm, MatrixTriangle storageTriangle,
            MatrixDiagonal diag, int n, ComplexMatrix a, out double rcond, out int info)
        {
            // Ztrcon takes 2n complex and n real workspace.
            ComplexVector work = new ComplexVector(2 * n);
            RealVector rwork = new RealVector(n);

            LapackRoutines.Ztrcon(norm, storageTriangle, diag, n, a, out rcond, work, rwork, out info);
        }
        #endregion

        #region Cholesky operations

        public override void CholeskyDecompose(
            MatrixTriangle storageTriangle, int n, ComplexMatrix a, out int info)
        {
            // Only the half named by storageTriangle is read and overwritten with the Cholesky
            // factor.
            LapackRoutines.Zpotrf(storageTriangle, n, a, out info);
        }

        public override void CholeskyInvert(MatrixTriangle storageTriangle, int n, ComplexMatrix a, out int info)
        {
            // a must already hold the factor from CholeskyDecompose for the same triangle; it is
            // replaced by the inverse in that half.
            LapackRoutines.Zpotri(storageTriangle, n, a, out info);
        }

        public override void CholeskySolve(
            MatrixTriangle storageTriangle, int n, int nrhs, ComplexMatrix a, ComplexMatrix b, out int info)
        {
            LapackRoutines.Zpotrs(storageTriangle, n, nrhs, a, b, out info);
        }

        public override void CholeskyEstimateCondition(
            MatrixTriangle storageTriangle, int n, ComplexMatrix a, double aNorm, out double rcond, out int info)
        {
            // Zpocon takes 2n complex and n real workspace.
            ComplexVector work = new ComplexVector(2 * n);
            RealVector rwork = new RealVector(n);

            LapackRoutines.Zpocon(storageTriangle, n, a, aNorm, out rcond, work, rwork, out info);
        }
        #endregion

        #region Symmetric and Hermitian operations

        public override void HermitianDecompose(
            MatrixTriangle storageTriangle, int n, ComplexMatrix a, IntVector ipiv, out int info)
        {
            // The option string is the single triangle letter, 'U' or 'L'.
            int nb = LapackRoutines.Ilaenv(1, "ZHETRF",
                ToLapackChar(storageTriangle).ToString(), n, -1, -1, -1);
            int lwork = n * nb;
            ComplexVector work = new ComplexVector(lwork);

            LapackRoutines.Zhetrf(storageTriangle, n, a, ipiv, work, lwork, out info);
        }

        public override void HermitianSolve(
            MatrixTriangle storageTriangle, int n, int nrhs, ComplexMatrix a, IntVector ipiv, ComplexMatrix b, out int info)
        {
            LapackRoutines.Zhetrs(storageTriangle, n, nrhs, a, ipiv, b, out info);
        }

        public override void HermitianInvert(MatrixTriangle storageTriangle, int n, ComplexMatrix a, IntVector ipiv, out int info)
        {
            // Zhetri gets exactly n complex workspace elements and no block-size query.
            ComplexVector work = new ComplexVector(n);

            LapackRoutines.Zhetri(storageTriangle, n, a, ipiv, work, out info);
        }

        public override void HermitianEstimateCondition(
            MatrixTriangle storageTriangle, int n, ComplexMatrix a, IntVector ipiv, double anorm, out double rcond, out int info)
        {
            // Zhecon takes 2n complex workspace and no real workspace.
            ComplexVector work = new ComplexVector(2 * n);

            LapackRoutines.Zhecon(storageTriangle, n, a, ipiv, anorm, out rcond, work, out info);
        }
        #endregion

        #region Singular value decomposition
        public override void SingularValueDecompose(
            Char jobz, int m, int n, ComplexMatrix a, RealVector s, ComplexMatrix u, ComplexMatrix vt, out int info)
        {
            // Real workspace is fixed up front from k = min(m, n): with jobz 'N' it is 5k,
            // otherwise e.g. m = 4, n = 3 gives k = 3, max(22, 15) = 22 and lrwork 66; iwork is
            // 8k, here 24.
            int k = Math.Min(m, n);
            int lrwork = (jobz == 'N') ? 5 * k
                : k * Math.Max(5 * k + 7, 2 * Math.Max(m, n) + 2 * k + 1);
            RealVector rwork = new RealVector(lrwork);
            IntVector iwork = new IntVector(8 * k);

            ComplexVector query = new ComplexVector(1);
            int lwork = -1;
            // Passing -1 as the length asks Zgesdd only for the optimal complex workspace size,
            // written to query[0] and converted to int through double.
            LapackRoutines.Zgesdd(jobz, m, n, a, s, u, vt, query, -1, rwork, iwork, out info);
            lwork = (int)(double)query[0];

            // The second call does the actual decomposition with the queried size, overwriting a
            // and filling s, u and vt as jobz requests.
            query = new ComplexVector(lwork);
            LapackRoutines.Zgesdd(jobz, m, n, a, s, u, vt, query, lwork, rwork, iwork, out info);
        }
        #endregion

        #region Eigenvalue decomposition
        public override void HermitianEigenvalueDecompose(
            Char jobz, MatrixTriangle storageTriangle, int n, ComplexMatrix a, RealVector w,
            out int info)
        {
            ComplexVector work = new ComplexVector(1);
            RealVector rwork = new RealVector(1);
            IntVector iwork = new IntVector(1);

            // Query optimal workspace size
            LapackRoutines.Zheevd(jobz, storageTriangle, n, a,
                w, work, -1, rwork, -1, iwork, -1, out info);

            // Extract result
            int lwork = (int)work[0].Re;
            // Each of the three arrays reports its own optimal length in element 0, so all three
            // are reallocated before the real call.
            work = new ComplexVector(lwork);
            int lrwork = (int)rwork[0];
            rwork = new RealVector(lrwork);
            int liwork = iwork[0];
            iwork = new IntVector(liwork);
            LapackRoutines.Zheevd(jobz, storageTriangle, n, a, w, work, lwork, rwork, lrwork,
                iwork, liwork, out info);
        }

        public override void EigenvalueDecompose(
            Char jobvl, Char jobvr, int n, ComplexMatrix a, ComplexVector w, ComplexMatrix vl, ComplexMatrix vr,
            out int info)
        {
            ComplexVector work = new ComplexVector(1);
            // Only the complex workspace is queried; the real workspace is always 2n.
            RealVector rwork = new RealVector(2 * n);

            // Query optimal workspace size
            LapackRoutines.Zgeev(jobvl, jobvr, n, a, w, vl, vr, work, -1, rwork, out info);

            // Extract result
            int lwork = (int)work[0].Re;
            work = new ComplexVector(lwork);
            LapackRoutines.Zgeev(jobvl, jobvr, n, a, w, vl, vr, work, lwork, rwork, out info);
        }
        #endregion

        #region Matrix band operations

        public override void BandLUDecompose(
            int m, int n, int kl, int ku, ComplexMatrix ab, IntVector ipiv, out int info)
        {
            // ab holds the band matrix in band storage with kl subdiagonals and ku superdiagonals;
            // it is factored in place and ipiv receives the pivots.
            LapackRoutines.ZGBTRF(m, n, kl, ku, ab, ipiv, out info);
        }

        public override void BandLUSolve(TransposeOperation trans,
            int n, int kl, int ku, int nrhs, ComplexMatrix ab, IntVector ipiv, ComplexMatrix b, out int info)
        {
            // ab and ipiv must come from BandLUDecompose with the same kl and ku.
            LapackRoutines.ZGBTRS(trans, n, kl, ku, nrhs, ab, ipiv, b, out info);
        }

        public override void BandLUEstimateCondition(MatrixNorm norm,
            int n, int kl, int ku, ComplexMatrix ab, IntVector ipiv, double anorm, out double rcond, out int info)
        {
            // ZGBCON takes 2n complex and n real workspace.
            ComplexVector work = new ComplexVector(2 * n);
            RealVector rwork = new RealVector(n);

            LapackRoutines.ZGBCON(norm, n, kl, ku, ab, ipiv, anorm, out rcond,
                work, rwork, out info);
        }
        #endregion

        #region Band Cholesky operations

        public override void BandCholeskyDecompose(MatrixTriangle storageTriangle,
            int n, int kd, ComplexMatrix ab, out int info)
        {
            // kd is the number of off-diagonals stored in ab for the chosen triangle.
            LapackRoutines.Zpbtrf(storageTriangle, n, kd, ab, out info);
        }

        public override void BandCholeskySolve(
            MatrixTriangle storageTriangle, int n, int kd, int nrhs, ComplexMatrix ab, ComplexMatrix b, out int info)
        {
            LapackRoutines.Zpbtrs(storageTriangle, n, kd, nrhs, ab, b, out info);
        }

        public override void BandCholeskyEstimateCondition(MatrixTriangle storageTriangle,
            int n, int kd, ComplexMatrix ab, double anorm, out double rcond, out int info)
        {
            ComplexVector work = new ComplexVector(2 * n);
            RealVector rwork = new RealVector(n);

            // Zpbcon takes 2n complex and n real workspace and expects ab already factored by
            // BandCholeskyDecompose.
            LapackRoutines.Zpbcon(storageTriangle, n, kd, ab, anorm, out rcond, work, rwork, out info);
        }
        #endregion

        #region Utility methods

        #region Information properties

        public override String Name
        {
            get
            {
                return "Managed implementation";
            }
        }

        public override ProcessorArchitecture Platform
        {
            get
            {
                // MSIL marks this implementation as processor-neutral managed code.
                return ProcessorArchitecture.MSIL;
            }
        }
        #endregion


        #region Generic operations

        internal void SetCoreProvider(CoreProvider provider)
        {
            // A null provider is ignored, so any previously stored operations stay in place;
            // ReferenceEquals bypasses any overloaded equality on CoreProvider.
            if (!Object.ReferenceEquals(provider, null))
                coreOperations = provider.DecompositionOperations;
        }
        #endregion
        #endregion
    }
}
