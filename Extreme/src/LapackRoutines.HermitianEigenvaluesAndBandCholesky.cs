using System;
using System.Linq;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra.Implementation;
using Extreme.Mathematics.Generic;

using Extreme.Collections;
using static Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack;

namespace Extreme
{
    internal partial class LapackRoutines
    {
        // ==================================================================
        // ZHEEVD
        public static void Zheevd(char jobz, MatrixTriangle uplo, int order,
            Array2D<DoubleComplex> matrix, Array1D<double> eigenvalues, Array1D<DoubleComplex> work, int workLength,
            Array1D<double> realWork, int realWorkLength, Array1D<int> integerWork, int integerWorkLength, out int info)
        {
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
            double matrixNorm = 0;
            double bigNumber = 0;
            double precision = 0;
            double maxScale = 0;
            double minScale = 0;
            double safeMinimum = 0;
            double sigma = 0;
            double smallNumber = 0;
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
                    optimalWork = Math.Max(minWork, order + order * Ilaenv(1, "ZHETRD", ManagedLapack.ToLapackChar(uplo).ToString(), order,
                        -1, -1, -1));
                    optimalRealWork = minRealWork;
                    optimalIntegerWork = minIntegerWork;
                }
                // Sizes are written before the length checks so that a workspace query (any length
                // of -1) returns them. The same values are written again at the end because the
                // work arrays are overwritten during the computation.
                work[0] = new DoubleComplex(optimalWork);
                realWork[0] = optimalRealWork;
                integerWork[0] = optimalIntegerWork;
                if (workLength < minWork && !query) info = -8;
                else
                    if (realWorkLength < minRealWork && !query) info = -10;
                    else
                        if (integerWorkLength < minIntegerWork && !query) info = -12;
            }
            if (info != 0)
            {
                CoreImplementations.LinearAlgebra.XERBLA("ZHEEVD", -info);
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
                if (wantVectors) matrix[0, 0] = DoubleComplex.One;
                return;
            }
            // Get machine constants.
            safeMinimum = LapackRoutines.DLAMCH('S');
            precision = LapackRoutines.DLAMCH('P');
            smallNumber = safeMinimum / precision;
            bigNumber = 1 / smallNumber;
            minScale = Math.Sqrt(smallNumber);
            maxScale = Math.Sqrt(bigNumber);
            // Scale matrix to allowable range, if necessary.
            matrixNorm = LapackRoutines.ZLANHE(MatrixNorm.Maximum, uplo, order, matrix, realWork);
            scaled = 0;
            // Scale only when the largest entry is positive but below sqrt(safeMinimum/precision),
            // or above its reciprocal's square root. A zero matrix stays unscaled, which avoids a
            // division by zero when computing sigma.
            if (matrixNorm > 0 && matrixNorm < minScale)
            {
                scaled = 1;
                sigma = minScale / matrixNorm;
            }
            else
                if (matrixNorm > maxScale)
                {
                    scaled = 1;
                    sigma = maxScale / matrixNorm;
                }
            if (scaled == 1)
            {
                LapackRoutines.ZLASCL(ManagedLapack.ToLapackChar(uplo),
                    0, 0, 1.0, sigma, order,
                    order, matrix, out info);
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
            LapackRoutines.O(uplo, order, matrix, eigenvalues, realWork.From(offDiagonalIndex),
                work.From(tauIndex), work.From(workIndex), workRemaining, out innerInfo);
            // For eigenvalues only, solve the tridiagonal problem directly. For eigenvectors,
            // compute those of the tridiagonal matrix, apply the unitary reduction to them
            // and copy the result into the matrix.
            if (!wantVectors)
            {
                DSTERF(order, eigenvalues, realWork.From(offDiagonalIndex), out info);
            }
            else
            {
                LapackRoutines.O('I', order, eigenvalues, realWork.From(offDiagonalIndex),
                    work.AsArray2DFrom(workIndex, order),
                    work.From(work2Index), work2Remaining,
                    realWork.From(realWorkIndex), realWorkRemaining, integerWork, integerWorkLength, out info);
                // Apply the unitary reflectors from the tridiagonal reduction, stored in matrix
                // and tau, to the tridiagonal eigenvectors. The order matters: this must follow
                // the eigensolve and come before the copy into matrix.
                LapackRoutines.ZUNMTR(MatrixOperationSide.Left, uplo,
                    TransposeOperation.None, order, order,
                    matrix,
                    work.From(tauIndex),
                    work.AsArray2DFrom(workIndex, order),
                    work.From(work2Index), work2Remaining, out innerInfo);
                // Copy the back-transformed eigenvectors from the workspace over the input matrix,
                // which the method returns as its eigenvector result.
                ManagedLapack.ZLACPY(MatrixTriangle.Both, order, order, work.AsArray2DFrom(workIndex, order), matrix);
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
                CoreImplementations.LinearAlgebra.MultiplyInPlace(scaleCount, 1 / sigma, eigenvalues);
            }
            work[0] = new DoubleComplex(optimalWork);
            realWork[0] = optimalRealWork;
            integerWork[0] = optimalIntegerWork;
        }

        // ZHEEVD


        // ==================================================================
        // ZPBCON
        public static void Zpbcon(MatrixTriangle uplo, int order, int bandwidth,
            Array2D<DoubleComplex> matrix, double norm, out double reciprocalCondition,
            Array1D<DoubleComplex> work, Array1D<double> realWork, out int info)
        {
            reciprocalCondition = 0;
            info = 0;
            bool upper = false;
            MatrixNorm normType = MatrixNorm.OneNorm;
            int maxIndex = 0;
            int estimateStep = 0;
            double inverseNorm = 0;
            double scale = 0;
            double scaleL = 0;
            double scaleU = 0;
            double safeMinimum = 0;
            DoubleComplex dummy = DoubleComplex.Zero;
            Array1D<int> estimateState = new Array1D<int>(3);
            int leadingDimension = matrix.LeadingDimension;
            // The absolute-value delegate is created once and cached in a shared field.
            if (ahc == null)
                ahc = new Func<DoubleComplex, double>(Cabs1);
            Func<DoubleComplex, double> abs1 = ahc;
            //
            // Test the input parameters.
            //
            info = 0;
            upper = (uplo == MatrixTriangle.Upper);
            if (!(upper || uplo == MatrixTriangle.Lower))
            {
                info = -1;
            }
            else
                if (order < 0)
                {
                    info = -2;
                }
                else
                    if (bandwidth < 0)
                    {
                        info = -3;
                    }
                    else
                        if (leadingDimension < bandwidth + 1)
                        {
                            info = -5;
                        }
                        else
                            if (norm < 0)
                            {
                                info = -6;
                            }
            if (info != 0)
            {
                CoreImplementations.LinearAlgebra.XERBLA("ZPBCON", -info);
                return;
            }
            //
            //     Quick return if possible
            //
            reciprocalCondition = 0;
            if (order == 0)
            {
                // An empty matrix is treated as perfectly conditioned. A zero norm leaves the
                // estimate at 0.
                reciprocalCondition = 1;
                return;
            }
            else
                if (norm == 0)
                {
                    return;
                }
            //
            //     Estimate the 1-norm of the inverse.
            //
            safeMinimum = LapackRoutines.DLAMCH('S');
            estimateStep = 0;
            normType = MatrixNorm.OneNorm;
            while (true)
            {
                // Reverse-communication estimator: each call sets estimateStep to request another
                // solve on work, and 0 means inverseNorm is final. The work entries from order
                // onward are its private scratch and must not be touched by the solves.
                LapackRoutines.ZLACN2(order, work.From(order), work, ref inverseNorm, ref estimateStep, estimateState);
                if (estimateStep == 0)
                    break;
                // Each pass solves with A = U'*U (or L*L') by two scaled triangular solves, so
                // that the estimator sees A^{-1}·x.
                if (upper)
                {
                    LapackRoutines.ZLATBS(MatrixTriangle.Upper,
                        TransposeOperation.ConjugateTranspose,
                        MatrixDiagonal.NonUnitDiagonal, normType,
                        order, bandwidth, matrix, work, out scaleL,
                        realWork, out info);
                    // Every solve is given OneNorm, so each computes the column norms in realWork
                    // again.
                    normType = MatrixNorm.OneNorm;
                    LapackRoutines.ZLATBS(MatrixTriangle.Upper,
                        TransposeOperation.None,
                        MatrixDiagonal.NonUnitDiagonal, normType,
                        order, bandwidth, matrix, work, out scaleU,
                        realWork, out info);
                }
                else
                {
                    LapackRoutines.ZLATBS(MatrixTriangle.Lower,
                        TransposeOperation.None,
                        MatrixDiagonal.NonUnitDiagonal, normType,
                        order, bandwidth, matrix, work, out scaleL,
                        realWork, out info);
                    normType = MatrixNorm.OneNorm;
                    LapackRoutines.ZLATBS(MatrixTriangle.Lower,
                        TransposeOperation.ConjugateTranspose,
                        MatrixDiagonal.NonUnitDiagonal, normType,
                        order, bandwidth, matrix, work, out scaleU,
                        realWork, out info);
                }
                scale = scaleL * scaleU;
                if (scale != 1)
                {
                    maxIndex = CoreImplementations.LinearAlgebra.AbsoluteMaxIndex(order, work);
                    // If rescaling by 1/scale would overflow the largest entry, or the scale is
                    // zero, stop and report reciprocalCondition 0, which means numerically
                    // singular.
                    if (scale < abs1(work[maxIndex]) * safeMinimum || scale == 0)
                    {
                        return;
                    }
                    LapackRoutines.ZDRSCL(order, scale, work);
                }
            }
            //
            //     Compute the estimate of the reciprocal condition number.
            //
            if (inverseNorm != 0)
                reciprocalCondition = 1 / inverseNorm / norm;
        }

        // ZPBCON


        // ==================================================================
        // ZPBTF2
        public static void V(MatrixTriangle uplo, int order, int bandwidth,
            Array2D<DoubleComplex> matrix, out int info)
        {
            info = 0;
            Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, DoubleComplex>
                operations = CoreImplementations.LinearAlgebra;

            bool upper = false;
            int column = 0;
            int stride = 0;
            int count = 0;
            double diagonal = 0;
            int leadingDimension = matrix.LeadingDimension;
            info = 0;
            upper = uplo == MatrixTriangle.Upper;
            if (!(upper || uplo == MatrixTriangle.Lower))
            {
                info = -1;
            }
            else
                if (order < 0)
                {
                    info = -2;
                }
                else
                    if (bandwidth < 0)
                    {
                        info = -3;
                    }
                    else
                        if (leadingDimension < bandwidth + 1)
                        {
                            info = -5;
                        }
            if (info != 0)
            {
                operations.XERBLA("ZPBTF2", -info);
                return;
            }
            //
            //     Quick return if possible
            //
            if (order == 0)
                return;
            // In band storage, stepping one column right and one row up reaches the next diagonal
            // element, so a stride of leadingDimension-1 walks a row of the full matrix through
            // the band.
            stride = Math.Max(1, leadingDimension - 1);
            if (upper)
            {
                // Compute the Cholesky factorization A = U'*U.
                for (column = 0; column < order; column++)
                {
                    // Upper band storage keeps the diagonal in row bandwidth. Lower storage keeps
                    // it in row 0.
                    diagonal = matrix[bandwidth, column].Re;
                    // A non-positive pivot means the matrix is not positive definite. The value is
                    // written back and info is set to the 1-based column at which this happened.
                    if (diagonal <= 0)
                    {
                        matrix[bandwidth, column] = new DoubleComplex(diagonal);
                        info = column + 1;
                        return;
                    }
                    diagonal = Math.Sqrt(diagonal);
                    matrix[bandwidth, column] = new DoubleComplex(diagonal);
                    // The update reaches only as many following columns as lie inside the band,
                    // and fewer near the last column. For example, bandwidth 3 at column order-2
                    // gives 1.
                    count = Math.Min(bandwidth, order - column - 1);
                    if (count > 0)
                    {
                        operations.MultiplyInPlace(count,
                            1 / diagonal, matrix.VectorFrom(bandwidth - 1, column + 1, stride));
                        // The row is conjugated around the rank-one update so that the update uses
                        // the conjugate-transpose row. It is then conjugated back to restore the
                        // stored values.
                        ZLACGV(count, matrix.VectorFrom(bandwidth - 1, column + 1, stride));
                        operations.HermitianRankUpdate(MatrixTriangle.Upper,
                            count, -1,
                            matrix.VectorFrom(bandwidth - 1, column + 1, stride),
                            matrix.From(bandwidth, column + 1, stride));
                        ZLACGV(count, matrix.VectorFrom(bandwidth - 1, column + 1, stride));
                    }
                }
            }
            else
            {
                // Compute the Cholesky factorization A = L*L'.
                for (column = 0; column < order; column++)
                {
                    diagonal = matrix[0, column].Re;
                    if (diagonal <= 0)
                    {
                        matrix[0, column] = new DoubleComplex(diagonal);
                        info = column + 1;
                        return;
                    }
                    diagonal = Math.Sqrt(diagonal);
                    matrix[0, column] = new DoubleComplex(diagonal);
                    count = Math.Min(bandwidth, order - column - 1);
                    if (count > 0)
                    {
                        operations.MultiplyInPlace(count, 1 / diagonal, matrix.ColumnFrom(1, column));
                        operations.HermitianRankUpdate(MatrixTriangle.Lower, count, -1, matrix.ColumnFrom(1, column), matrix.From(0, column + 1, stride));
                    }
                }
            }
        }

        // ZPBTF2


        // ==================================================================
        // ZPBTRF
        public static void Zpbtrf(MatrixTriangle uplo, int order, int bandwidth,
             Array2D<DoubleComplex> matrix, out int info)
        {
            info = 0;
            Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, DoubleComplex>
                operations = CoreImplementations.LinearAlgebra;
            int column = 0;
            int rows2 = 0;
            int rows3 = 0;
            int blockWidth = 0;
            int index = 0;
            int workColumn = 0;
            int blockColumn = 0;
            int blockSize = 0;
            Array2D<DoubleComplex> workMatrix = new Array2D<DoubleComplex>(33,
                32);
            int leadingDimension = matrix.LeadingDimension;
            info = 0;
            if (uplo != MatrixTriangle.Upper && uplo != MatrixTriangle.Lower)
            {
                info = -1;
            }
            else
                if (order < 0)
                {
                    info = -2;
                }
                else
                    if (bandwidth < 0)
                    {
                        info = -3;
                    }
                    else
                        if (leadingDimension < bandwidth + 1)
                        {
                            info = -5;
                        }
            if (info != 0)
            {
                operations.XERBLA("ZPBTRF", -info);
                return;
            }
            //
            //     Quick return if possible
            //
            if (order == 0)
                return;
            //
            //     Determine the block size for this environment.
            //
            blockSize = Ilaenv(1, "ZPBTRF", ManagedLapack.ToLapackChar(uplo).ToString(), order, bandwidth, -1, -1);
            // The workspace is a fixed 33x32 array, so the block size is capped at 32.
            blockSize = Math.Min(blockSize, 32);
            // Blocking pays off only when a block fits inside the band. Otherwise, and when no
            // block size is suggested, the unblocked code is used.
            if (blockSize <= 1 || blockSize > bandwidth)
            {
                //
                //        Use unblocked code.
                //
                V(uplo, order, bandwidth, matrix, out info);
            }
            else
            {
                //
                //        Use blocked code.
                //
                if (uplo == MatrixTriangle.Upper)
                {
                    //
                    //           Compute the Cholesky factorization A = U'*U.
                    //
                    //           Zero the upper triangle of WORK.
                    //
                    for (workColumn = 0; workColumn <= blockSize - 1; workColumn++)
                    {
                        Array1D<DoubleComplex> x;
                        x = workMatrix.Column(workColumn);
                        // Entries the copy below never fills must be zero, because the triangular
                        // solve and rank update read the whole blockWidth-by-rows3 block.
                        ArrayKernels.O(workColumn, DoubleComplex.Zero, x);
                    }
                    for (column = 0; blockSize > 0 && column <= order - 1 || blockSize < 0 && column >= order - 1; column = column + blockSize)
                    {
                        blockWidth = Math.Min(blockSize, order - column);
                        // Factor the diagonal block with the dense routine, treating the band
                        // storage with stride leadingDimension-1 as a full matrix. A failure index
                        // from that block is offset by column to give the global 1-based failing
                        // column.
                        Z(uplo, blockWidth, matrix.From(bandwidth, column, leadingDimension - 1), out index);
                        if (index != 0)
                        {
                            info = column + index;
                            return;
                        }
                        if (column + blockWidth < order)
                        {
                            // rows2 is the number of columns coupled to this block that lie inside
                            // the band's stored triangle. rows3 is the number that reach the
                            // corner outside it. For example, with bandwidth 5, blockWidth 2 and
                            // plenty of rows, rows2=3 and rows3=2.
                            rows2 = Math.Min(bandwidth - blockWidth, order - column - blockWidth);
                            rows3 = Math.Min(blockWidth, order - column - bandwidth);
                            if (rows2 > 0)
                            {
                                //
                                //              Update S21.
                                //
                                operations.TriangularSolveInPlace(MatrixOperationSide.Left,
                                    MatrixTriangle.Upper,
                                    TransposeOperation.ConjugateTranspose,
                                    MatrixDiagonal.NonUnitDiagonal,
                                    blockWidth, rows2, DoubleComplex.One,
                                    matrix.From(bandwidth, column, leadingDimension - 1), matrix.From(bandwidth - blockWidth, column + blockWidth, leadingDimension - 1));
                                //
                                //              Update S22.
                                //
                                operations.HermitianRankUpdate(MatrixTriangle.Upper,
                                    TransposeOperation.ConjugateTranspose,
                                    rows2, blockWidth, -1,
                                    matrix.From(bandwidth - blockWidth, column + blockWidth, leadingDimension - 1),
                                    1, matrix.From(bandwidth, column + blockWidth, leadingDimension - 1));
                            }
                            // The A13 corner is only triangularly present in band storage. It is
                            // copied into the dense work block so that level-3 operations can run
                            // on it, and copied back afterwards.
                            if (rows3 > 0)
                            {
                                //
                                //              Copy the lower triangle of A13 into the work array WORK.
                                //
                                for (blockColumn = 0; blockColumn <= rows3 - 1; blockColumn++)
                                {
                                    Array1D<DoubleComplex> y;
                                    y = workMatrix.Column(blockColumn);
                                    for (index = blockColumn + 1; index <= blockWidth; index++)
                                    {
                                        y[index - 1] = matrix[index - blockColumn - 1, blockColumn + column + bandwidth];
                                    }
                                }
                                //
                                //              Update A13 (in the work array WORK).
                                //
                                operations.TriangularSolveInPlace(MatrixOperationSide.Left,
                                    MatrixTriangle.Upper,
                                    TransposeOperation.ConjugateTranspose,
                                    MatrixDiagonal.NonUnitDiagonal,
                                    blockWidth, rows3, DoubleComplex.One,
                                    matrix.From(bandwidth, column, leadingDimension - 1), workMatrix);
                                //
                                //              Update A23.
                                //
                                if (rows2 > 0)
                                    operations.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose,
                                        TransposeOperation.None, rows2,
                                        rows3, blockWidth, -DoubleComplex.One,
                                        matrix.From(bandwidth - blockWidth, column + blockWidth, leadingDimension - 1),
                                        workMatrix, DoubleComplex.One,
                                        matrix.From(blockWidth, column + bandwidth, leadingDimension - 1));
                                //
                                //              Update A33.
                                //
                                operations.HermitianRankUpdate(MatrixTriangle.Upper,
                                    TransposeOperation.ConjugateTranspose,
                                    rows3, blockWidth, -1,
                                    workMatrix, 1, matrix.From(bandwidth, column + bandwidth, leadingDimension - 1));
                                //
                                //              Copy the lower triangle of A13 back into place.
                                //
                                for (blockColumn = 0; blockColumn <= rows3 - 1; blockColumn++)
                                {
                                    Array1D<DoubleComplex> y;
                                    y = workMatrix.Column(blockColumn);
                                    for (index = blockColumn + 1; index <= blockWidth; index++)
                                    {
                                        matrix[index - blockColumn - 1, blockColumn + column + bandwidth] = y[index - 1];
                                    }
                                }
                            }
                        }
                    }
                }
                else
                {
                    // Compute the Cholesky factorization A = L*L'.
                    // Zero the lower triangle of WORK.

                    for (workColumn = 0; workColumn <= blockSize - 1; workColumn++)
                    {
                        Array1D<DoubleComplex> x;
                        x = workMatrix.Column(workColumn);
                        // For the lower case only the strictly lower part is cleared, because the
                        // transposed A31 fills the upper triangle.
                        ArrayKernels.O(blockSize - workColumn - 1,  DoubleComplex.Zero,
                           x.From(workColumn + 1));
                    }
                    for (column = 0; blockSize > 0 && column <= order - 1 || blockSize < 0 && column >= order - 1; column = column + blockSize)
                    {
                        blockWidth = Math.Min(blockSize, order - column);
                        Z(uplo, blockWidth, matrix.From(0, column, leadingDimension - 1), out index);
                        if (index != 0)
                        {
                            info = column + index;
                            return;
                        }
                        if (column + blockWidth < order)
                        {
                            rows2 = Math.Min(bandwidth - blockWidth, order - column - blockWidth);
                            rows3 = Math.Min(blockWidth, order - column - bandwidth);
                            if (rows2 > 0)
                            {
                                //
                                //              Update S21.
                                //
                                operations.TriangularSolveInPlace(MatrixOperationSide.Right,
                                    MatrixTriangle.Lower,
                                    TransposeOperation.ConjugateTranspose,
                                    MatrixDiagonal.NonUnitDiagonal,
                                    rows2, blockWidth, DoubleComplex.One,
                                    matrix.From(0, column, leadingDimension - 1), matrix.From(blockWidth, column, leadingDimension - 1));
                                //
                                //              Update S22.
                                //
                                operations.HermitianRankUpdate(MatrixTriangle.Lower,
                                    TransposeOperation.None,
                                    rows2, blockWidth, -1,
                                    matrix.From(blockWidth, column, leadingDimension - 1),
                                    1, matrix.From(0, column + blockWidth, leadingDimension - 1));
                            }
                            if (rows3 > 0)
                            {
                                //
                                //              Transpose A31 into upper triangular part of WORK.
                                //
                                for (blockColumn = 0; blockColumn <= blockWidth - 1; blockColumn++)
                                {
                                    Array1D<DoubleComplex> y;
                                    y = workMatrix.Column(blockColumn);
                                    for (index = 1; index <= System.Math.Min(blockColumn + 1, rows3); index++)
                                    {
                                        y[index - 1] = matrix[bandwidth - blockColumn + index - 1, blockColumn + column];
                                    }
                                }
                                //
                                //              Update A13 in the upper triangular part of WORK.
                                //
                                operations.TriangularSolveInPlace(MatrixOperationSide.Right,
                                    MatrixTriangle.Lower,
                                    TransposeOperation.ConjugateTranspose,
                                    MatrixDiagonal.NonUnitDiagonal,
                                    rows3, blockWidth, DoubleComplex.One,
                                    matrix.From(0, column, leadingDimension - 1), workMatrix);
                                //
                                //              Update A23.
                                //
                                if (rows2 > 0)
                                    operations.MultiplyAndAddInPlace(TransposeOperation.None,
                                        TransposeOperation.ConjugateTranspose,
                                        rows3, rows2, blockWidth, -DoubleComplex.One,
                                        workMatrix, matrix.From(blockWidth, column, leadingDimension - 1),
                                        DoubleComplex.One,
                                        matrix.From(bandwidth - blockWidth, column + blockWidth, leadingDimension - 1));
                                //
                                //              Update A33.
                                //
                                operations.HermitianRankUpdate(MatrixTriangle.Lower,
                                    TransposeOperation.None, rows3, blockWidth, -1,
                                    workMatrix, 1,
                                    matrix.From(0, column + bandwidth, leadingDimension - 1));
                                //
                                //              Copy A31 back into place.
                                //
                                for (blockColumn = 0; blockColumn <= blockWidth - 1; blockColumn++)
                                {
                                    Array1D<DoubleComplex> y;
                                    y = workMatrix.Column(blockColumn);
                                    for (index = 1; index <= Math.Min(blockColumn + 1, rows3); index++)
                                    {
                                        matrix[bandwidth - blockColumn + index - 1, blockColumn + column] = y[index - 1];
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        // ZPBTRF


        // ==================================================================
        // ZPBTRS
        public static void Zpbtrs(MatrixTriangle uplo, int order, int bandwidth, int rightHandSides,
            Array2D<DoubleComplex> matrix, Array2D<DoubleComplex> rhs, out int info)
        {
            info = 0;
            Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, DoubleComplex>
                operations = CoreImplementations.LinearAlgebra;

            bool upper = false;
            int column = 0;
            int matrixLeadingDimension = matrix.LeadingDimension;
            int rhsLeadingDimension = rhs.LeadingDimension;
            info = 0;
            upper = uplo == MatrixTriangle.Upper;
            if (!(upper || uplo == MatrixTriangle.Lower))
            {
                info = -1;
            }
            else
                if (order < 0)
                {
                    info = -2;
                }
                else
                    if (bandwidth < 0)
                    {
                        info = -3;
                    }
                    else
                        if (rightHandSides < 0)
                        {
                            info = -4;
                        }
                        else
                            if (matrixLeadingDimension < bandwidth + 1)
                            {
                                info = -6;
                            }
                            else
                                if (rhsLeadingDimension < Math.Max(1, order))
                                {
                                    info = -8;
                                }
            if (info != 0)
            {
                operations.XERBLA("ZPBTRS", -info);
                return;
            }
            //
            //     Quick return if possible
            //
            if (order == 0 || rightHandSides == 0)
                return;
            // Each right-hand side is solved in place by two triangular band solves with the
            // Cholesky factor, and their order must match the factorization form.
            if (upper)
            {
                //
                //        Solve A*X = B where A = U'*U.
                //
                for (column = 0; column <= rightHandSides - 1; column++)
                {
                    //
                    //           Solve U'*X = B, overwriting B with X.
                    //
                    operations.BandTriangularSolveInPlace(MatrixTriangle.Upper,
                        TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal,
                        order, bandwidth, matrix, rhs.Column(column));
                    //
                    //           Solve U*X = B, overwriting B with X.
                    //
                    operations.BandTriangularSolveInPlace(MatrixTriangle.Upper,
                        TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal,
                        order, bandwidth, matrix, rhs.Column(column));
                }
            }
            else
            {
                //
                //        Solve A*X = B where A = L*L'.
                //
                for (column = 0; column <= rightHandSides - 1; column++)
                {
                    //
                    //           Solve L*X = B, overwriting B with X.
                    //
                    operations.BandTriangularSolveInPlace(MatrixTriangle.Lower,
                        TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal,
                        order, bandwidth, matrix, rhs.Column(column));
                    //
                    //           Solve L'*X = B, overwriting B with X.
                    //
                    operations.BandTriangularSolveInPlace(MatrixTriangle.Lower,
                        TransposeOperation.ConjugateTranspose,
                        MatrixDiagonal.NonUnitDiagonal, order, bandwidth, matrix, rhs.Column(column));
                }

            }
        }

        // ZPBTRS


        // ==================================================================
        // ZPOTF2
        public static void Z(MatrixTriangle uplo, int order, Array2D<DoubleComplex> matrix, out int info)
        {
            info = 0;
            Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, DoubleComplex>
                operations = CoreImplementations.LinearAlgebra;

            bool upper = false;
            int column = 0;
            double diagonal = 0;
            int leadingDimension = matrix.LeadingDimension;
            info = 0;
            upper = uplo == MatrixTriangle.Upper;
            if (!(upper || uplo == MatrixTriangle.Lower))
            {
                info = -1;
            }
            else
                if (order < 0)
                {
                    info = -2;
                }
                else
                    if (leadingDimension < Math.Max(1, order))
                    {
                        info = -4;
                    }
            if (info != 0)
            {
                operations.XERBLA("ZPOTF2", -info);
                return;
            }
            //
            //     Quick return if possible
            //
            if (order == 0)
                return;
            if (upper)
            {
                //
                //        Compute the Cholesky factorization A = U'*U.
                //
                for (column = 0; column < order; column++)
                {
                    // The pivot is the diagonal minus the squared norm of the already-factored
                    // part of the column. Only the real part is kept, since the Hermitian diagonal
                    // is real.
                    diagonal = Mathematics.Generic.DoubleComplexOperations.Subtract(matrix[column, column].Re, operations.ConjugateDotProduct(column,
                        matrix.Column(column), matrix.Column(column))).Re;
                    // The pivot is rejected when it is non-positive or when the LapackRoutines.O(double) check
                    // on it returns true. In either case the failing value is stored and info is
                    // set to the 1-based column.
                    if (diagonal <= 0 || LapackRoutines.O(diagonal))
                    {
                        matrix[column, column] = new DoubleComplex(diagonal);
                        info = column + 1;
                        return;
                    }
                    diagonal = Math.Sqrt(diagonal);
                    matrix[column, column] = new DoubleComplex(diagonal);
                    //
                    //        Compute elements K+1:N of row K.
                    //
                    if (column + 1 < order)
                    {
                        // Conjugation before the product and undoing it afterwards gives the
                        // conjugated column needed for the row update without a separate copy.
                        ZLACGV(column, matrix.Column(column));
                        operations.MultiplyAndAddInPlace(TransposeOperation.Transpose,
                           column, order - column - 1, -DoubleComplex.One,
                           matrix.From(0, column + 1), matrix.Column(column), DoubleComplex.One,
                           matrix.RowFrom(column, column + 1));
                        ZLACGV(column, matrix.Column(column));
                        // Divide the updated row by the new diagonal to finish row k of U.
                        operations.MultiplyInPlace(order - column - 1,
                            1 / diagonal, matrix.RowFrom(column, column + 1));
                    }
                }
            }
            else
            {
                //
                //        Compute the Cholesky factorization A = L*L'.
                //
                for (column = 0; column < order; column++)
                {
                    diagonal = Mathematics.Generic.DoubleComplexOperations.Subtract(matrix[column, column].Re, operations.ConjugateDotProduct(column,
                        matrix.Row(column), matrix.Row(column))).Re;
                    if (diagonal <= 0 || LapackRoutines.O(diagonal))
                    {
                        matrix[column, column] = new DoubleComplex(diagonal);
                        info = column + 1;
                        return;
                    }
                    diagonal = Math.Sqrt(diagonal);
                    matrix[column, column] = new DoubleComplex(diagonal);
                    //
                    //        Compute elements K+1:N of column K.
                    //
                    if (column + 1 < order)
                    {
                        ZLACGV(column, matrix.Row(column));
                        operations.MultiplyAndAddInPlace(TransposeOperation.None,
                           order - column - 1, column, -DoubleComplex.One,
                           matrix.From(column + 1, 0), matrix.Row(column), DoubleComplex.One,
                           matrix.ColumnFrom(column + 1, column));
                        ZLACGV(column, matrix.Row(column));
                        // Divide the updated column by the new diagonal to finish column k of L.
                        operations.MultiplyInPlace(order - column - 1,
                            1 / diagonal, matrix.ColumnFrom(column + 1, column));
                    }
                }
            }
        }

        // ZPOTF2

    }
}
