using System;
using System.Linq;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme
{
    internal partial class GenericLapackRoutines<A>
    {
        public static void O(char jobType, int order, Array1D<A> diagonal, Array1D<A> offDiagonal, Array2D<Complex<A>> vectors, Array1D<Complex<A>> work, int workLength, Array1D<A> realWork, int realWorkLength, Array1D<int> intWork, int intWorkLength, out int info) 
        {
            info = 0;
            bool workspaceQuery = false; 
            int end = 0, index = 0, vectorMode = 0, pass = 0; 
            int j = 0, minIndex = 0, logOrder = 0, intWorkMin = 0, workOffset = 0, realWorkMin = 0, workMin = 0, blockSize = 0; 
            int smallSize = 0, start = 0; 
            A eps = Operations<A>.Zero, norm = Operations<A>.Zero, minValue = Operations<A>.Zero, tiny = Operations<A>.Zero; 
            int leadingDimension = vectors.LeadingDimension; 
            info = 0; 
            // A length of -1 in any of the three workspaces asks only for the sizes. Those are
            // written to element 0, and nothing else is computed.
            workspaceQuery = (workLength == -1 || realWorkLength == -1 || intWorkLength == -1); 
            if (jobType == 'N') vectorMode = 0; 
            else if (jobType == 'V') vectorMode = 1; 
            else if (jobType == 'I') vectorMode = 2; 
            else vectorMode = -1; 
            if (vectorMode < 0) info = -1; 
            else if (order < 0) info = -2; 
            else if (leadingDimension < 1 || (vectorMode > 0 && leadingDimension < Math.Max(1, order))) info = -6; 
            if (info == 0) 
            { 
                // Matrices no larger than this crossover size take the direct solver instead of
                // divide and conquer.
                smallSize = GenericLapackRoutines<A>.Ilaenv(9, "ZSTEDC", " ", 0, 0, 0, 0); 
                if (order <= 1 || vectorMode == 0) 
                { 
                    workMin = 1; 
                    intWorkMin = 1; 
                    realWorkMin = 1; 
                } 
                else if (order <= smallSize) 
                { 
                    workMin = 1; 
                    intWorkMin = 1; 
                    realWorkMin = 2 * (order - 1); 
                } 
                else if (vectorMode == 1) 
                { 
                    logOrder = Operations<A>.ToInt32(Operations<A>.Divide(Operations<A>.Log(Operations<A>.FromInt32(order)), 
                        Operations<A>.Log(Operations<A>.FromInt32(2)))); 
                    // The logarithm is taken in floating point and truncated, so it can land one
                    // below ceil(log2(order)). Two checks bring it up to the smallest power of two
                    // that is at least order, and the workspace sizes below depend on that.
                    if ((int)Elementary.Pow(2.0, logOrder) < order) logOrder++; 
                    if ((int)Elementary.Pow(2.0, logOrder) < order) logOrder++; 
                    workMin = order * order; 
                    realWorkMin = 3 * order + 2 * order * logOrder + 4 * (int)Elementary.Pow(order, 2) + 1; 
                    intWorkMin = 6 * order + 5 * order * logOrder + 6; 
                } 
                else if (vectorMode == 2) 
                { 
                    workMin = 1; 
                    realWorkMin = 4 * order + 2 * (int)Elementary.Pow(order, 2) + 1; 
                    intWorkMin = 5 * order + 3; 
                } 
        
                // The minimum sizes are reported back before validation, so a caller that passes
                // too little still learns how much is required.
                work[0] = Operations<Complex<A>>.FromInt32(workMin); 
                realWork[0] = Operations<A>.FromInt32(realWorkMin); 
                intWork[0] = intWorkMin; 
                if (workLength < workMin && !workspaceQuery) info = -8; 
                else if (realWorkLength < realWorkMin && !workspaceQuery) info = -10; 
                else if (intWorkLength < intWorkMin && !workspaceQuery) info = -12; 
            } 
            if (info != 0) 
            { 
                CoreImplementations<A>.Blas.XERBLA("ZSTEDC", -info); 
                return; 
            } 
            if (workspaceQuery) return; 
            if (order == 0) return; 
            if (order == 1) 
            { 
                if (vectorMode != 0) vectors[0, 0] = new Complex<A>(Operations<A>.One); 
                return; 
            } 
            if (vectorMode == 0) 
            { 
                GenericLapackRoutines<A>.DSTERF(order, diagonal, offDiagonal, out info); 
            } 
            else if (order <= smallSize) 
            { 
                GenericLapackRoutines<A>.V(jobType, order, diagonal, offDiagonal, vectors, realWork, out info); 
            } 
            else if (vectorMode == 2) 
            { 
                // In mode 'I' the real tridiagonal problem is solved in realWork, starting from an
                // identity matrix. The order*order result is then copied into the complex vectors
                // as purely real values.
                GenericLapackRoutines<A>.O(MatrixTriangle.Both, order, order, Operations<A>.Zero, 
                    Operations<A>.One, 
                    realWork.AsArray2DFrom(0, order)); 
                // The eigenvectors occupy the first order*order entries of realWork, and the
                // solver's scratch space starts after them.
                workOffset = order * order; 
                GenericLapackRoutines<A>.DSTEDC('I', order, diagonal, offDiagonal, realWork.AsArray2DFrom(0, order), realWork.From(workOffset), realWorkLength - workOffset, intWork, intWorkLength, out info); 
                for (j = 0; j < order; j++) 
                { 
                    var column = vectors.Column(j); 
                    for (index = 0; index < order; index++) column[index] = new Complex<A>(realWork[j * order + index]); 
                } 
            } 
            else 
            { 
                norm = GenericLapackRoutines<A>.DLANST(MatrixNorm.Maximum, order, diagonal, offDiagonal); 
                // A zero matrix needs no work. Its eigenvalues are the zero diagonal, and the
                // vectors are left as given.
                if (!Operations<A>.EqualTo(norm, Operations<A>.Zero)) 
                { 
                    eps = GenericLapackRoutines<A>.DLAMCH('E'); 
                    bool failed = false; 
                    start = 0; 
                    while (true) 
                    { 
                        if (start >= order) break; 
                        end = start; 
                        while (true) 
                        { 
                            if (end + 1 >= order) break; 
                            // Splitting happens where an off-diagonal entry is negligible next to
                            // the geometric mean of its two diagonal neighbours scaled by eps. A
                            // comparison of "not greater than" also splits when tiny is zero.
                            tiny = Operations<A>.Multiply( 
                                Operations<A>.Multiply(eps, Operations<A>.Sqrt(Operations<A>.Abs(diagonal[end]))), 
                                Operations<A>.Sqrt(Operations<A>.Abs(diagonal[end + 1]))); 
                            if (!Operations<A>.GreaterThan(Operations<A>.Abs(offDiagonal[end]), tiny)) break; 
                            end++; 
                        } 
                        blockSize = end - start + 1; 
                        if (blockSize > smallSize) 
                        { 
                            norm = GenericLapackRoutines<A>.DLANST(MatrixNorm.Maximum, blockSize, diagonal.From(start), offDiagonal.From(start)); 
                            // The block is scaled to unit max-norm before the divide-and-conquer
                            // step and scaled back afterwards. Only the diagonal is restored,
                            // because the off-diagonal holds no output.
                            GenericLapackRoutines<A>.O('G', 0, 0, norm, Operations<A>.One, blockSize, 1, 
                                diagonal.AsArray2DFrom(start, blockSize), out info); 
                            GenericLapackRoutines<A>.O('G', 0, 0, norm, Operations<A>.One, blockSize - 1, 1, 
                                offDiagonal.AsArray2DFrom(start, blockSize - 1), out info); 
                            GenericLapackRoutines<A>.ZLAED0(order, blockSize, diagonal.From(start), offDiagonal.From(start), vectors.From(0, start), work.AsArray2DFrom(0, order), order, 
                                realWork, intWork, out info); 
                            if (info > 0) 
                            { 
                                // A failure code from the sub-problem solver packs row and column
                                // into one value as (row) * (blockSize + 1) + column, relative to
                                // the block. Here it is re-encoded against the whole matrix with
                                // the block's start added to both parts. For example, with start =
                                // 4, blockSize = 3 and order = 10, an inner info of 6 (row 1,
                                // column 2) becomes (1 + 4) * 11 + 2 + 4 = 61.
                                info = (info / (blockSize + 1) + start) * (order + 1) + info % (blockSize + 1) + start; 
                                failed = true; 
                                break; 
                            } 
                            GenericLapackRoutines<A>.O('G', 0, 0, Operations<A>.One, norm, blockSize, 1, 
                                diagonal.AsArray2DFrom(start, blockSize), out info); 
                        } 
                        else 
                        { 
                            // A small block is solved directly with real eigenvectors. These are
                            // then multiplied into the block's columns of vectors through the
                            // complex work array, and the result is copied back.
                            GenericLapackRoutines<A>.V('I', blockSize, diagonal.From(start), offDiagonal.From(start), realWork.AsArray2DFrom(0, blockSize), 
                                realWork.From(blockSize * blockSize), out info); 
                            GenericLapackRoutines<A>.O(order, blockSize, vectors.From(0, start), realWork.AsArray2DFrom(0, blockSize), work.AsArray2DFrom(0, order), 
                                realWork.From(blockSize * blockSize)); 
                            GenericLapackRoutines<A>.O(MatrixTriangle.Both, order, blockSize, work.AsArray2DFrom(0, order), vectors.From(0, start)); 
                            if (info > 0) 
                            { 
                                // Here the failure is reported as the block's first and last
                                // positions, 1-based, packed with stride order+1.
                                info = (start + 1) * (order + 1) + end + 1; 
                                failed = true; 
                                break; 
                            } 
                        } 
                        start = end + 1; 
                    } 
                    // After splitting into independent blocks, the eigenvalues are only sorted
                    // within each block. This selection sort orders them ascending across the
                    // whole matrix and swaps the matching eigenvector columns with them. When the
                    // whole matrix was one block it is already sorted, so the pass is skipped.
                    if (!failed && blockSize != order) 
                    { 
                        for (pass = 2; pass <= order; pass++) 
                        { 
                            index = pass - 2; 
                            minIndex = index; 
                            minValue = diagonal[index]; 
                            for (j = pass - 1; j < order; j++) 
                            { 
                                if (Operations<A>.LessThan(diagonal[j], minValue)) 
                                { 
                                    minIndex = j; 
                                    minValue = diagonal[j]; 
                                } 
                            } 
                            if (minIndex != index) 
                            { 
                                diagonal[minIndex] = diagonal[index]; 
                                diagonal[index] = minValue; 
                                CoreImplementations<A>.Blas.Swap(order, vectors.Column(index), vectors.Column(minIndex)); 
                            } 
                        } 
                    } 
                } 
            } 
            // The workspace minimums are written again on exit because the solvers above use these
            // arrays as scratch.
            work[0] = Operations<Complex<A>>.FromInt32(workMin); 
            realWork[0] = Operations<A>.FromInt32(realWorkMin); 
            intWork[0] = intWorkMin; 
        } 

        /// <summary>
        /// This is the unblocked in-place inversion of a triangular matrix, going column by column.
        /// For the upper case, column j becomes -inv(Ujj) times the already-inverted leading block
        /// applied to column j. This requires the columns to the left to be inverted first, so j
        /// increases.
        /// </summary>
        public static void O(MatrixTriangle triangle, MatrixDiagonal diagonal, int order, Array2D<Complex<A>> matrix, out int info) 
        {
            info = 0;
            Mathematics.Implementation.LinearAlgebraOperations<A, Complex<A>> blas = CoreImplementations<A>.Blas; 
            bool nonUnit = false, upper = false; 
            int j = 0; 
            Complex<A> diagonalFactor = Complex<A>.Zero; 
            int leadingDimension = matrix.LeadingDimension; 
            info = 0; 
            upper = (triangle == MatrixTriangle.Upper); 
            nonUnit = (diagonal == MatrixDiagonal.NonUnitDiagonal); 
            if (!upper && triangle != MatrixTriangle.Lower) info = -1; 
            else if (!nonUnit && diagonal != MatrixDiagonal.UnitDiagonal) info = -2; 
            else if (order < 0) info = -3; 
            else if (leadingDimension < Math.Max(1, order)) info = -5; 
            if (info != 0) 
            { 
                blas.XERBLA("ZTRTI2", -info); 
                return; 
            } 
            if (upper)  
            { 
                for (j = 0; j < order; j++) 
                { 
                    if (nonUnit) 
                    { 
                        // The diagonal entry is inverted first, and its negation then scales the
                        // off-diagonal part of the column.
                        matrix[j, j] = Operations<Complex<A>>.Divide(Complex<A>.One, matrix[j, j]); 
                        diagonalFactor = Operations<Complex<A>>.Negate(matrix[j, j]); 
                    } 
                    else diagonalFactor = Operations<Complex<A>>.Negate(Complex<A>.One); 
                    blas.TriangularMultiplyInPlace(MatrixTriangle.Upper, TransposeOperation.None, diagonal, j, 
                        matrix, matrix.Column(j)); 
                    blas.MultiplyInPlace(j, diagonalFactor, matrix.Column(j)); 
                } 
            } 
            else 
            { 
                // For the lower case, the trailing block is inverted first, so j runs backwards.
                for (j = order - 1; j >= 0; j--) 
                { 
                    if (nonUnit) 
                    { 
                        matrix[j, j] = Operations<Complex<A>>.Divide(Complex<A>.One, matrix[j, j]); 
                        diagonalFactor = Operations<Complex<A>>.Negate(matrix[j, j]); 
                    } 
                    else diagonalFactor = Operations<Complex<A>>.Negate(Complex<A>.One); 
                    if (j + 1 < order) 
                    { 
                        blas.TriangularMultiplyInPlace(MatrixTriangle.Lower, TransposeOperation.None, diagonal, 
                            order - j - 1, matrix.From(j + 1, j + 1), matrix.ColumnFrom(j + 1, j)); 
                        blas.MultiplyInPlace(order - j - 1, diagonalFactor, matrix.ColumnFrom(j + 1, j)); 
                    } 
                } 
            } 
        }
        /// <summary>
        /// This is the blocked triangular inversion. It falls back to the unblocked routine when
        /// the tuned block size is 1 or covers the whole matrix.
        /// </summary>
        public static void Trtri(MatrixTriangle triangle, MatrixDiagonal diagonal, int order, Array2D<Complex<A>> matrix, out int info) 
        {
            info = 0;
            Mathematics.Implementation.LinearAlgebraOperations<A, Complex<A>> blas = CoreImplementations<A>.Blas; 
            bool nonUnit = false; 
            bool upper = false; 
            int j = 0, blockWidth = 0, blockSize = 0, lastStart = 0; 
            int leadingDimension = matrix.LeadingDimension; 
            info = 0; 
            upper = (triangle == MatrixTriangle.Upper); 
            nonUnit = (diagonal == MatrixDiagonal.NonUnitDiagonal); 
            if (!upper && triangle != MatrixTriangle.Lower) info = -1; 
            else if (!nonUnit && diagonal != MatrixDiagonal.UnitDiagonal) info = -2; 
            else if (order < 0) info = -3; 
            else if (leadingDimension < Math.Max(1, order)) info = -5; 
            if (info != 0) 
            { 
                blas.XERBLA("ZTRTRI", -info); 
                return; 
            } 
            if (order == 0) return; 
            if (nonUnit) 
            { 
                // A zero diagonal entry makes the matrix singular. info is left at the 1-based
                // index of the first such entry, and the method returns without changing the
                // matrix.
                for (info = 1; info <= order; info++) 
                { 
                    if (matrix[info - 1, info - 1] == Complex<A>.Zero) return; 
                } 
                info = 0; 
            } 
            blockSize = GenericLapackRoutines<A>.Ilaenv(1, "ZTRTRI", Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(triangle).ToString() + Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(diagonal).ToString(),  
                order, -1, -1, -1); 
            if (blockSize <= 1 || blockSize >= order) 
            { 
                GenericLapackRoutines<A>.O(triangle, diagonal, order, matrix, out info); 
            } 
            else 
            { 
                if (upper) 
                { 
                    for (j = 0; j <= order - 1; j += blockSize) 
                    { 
                        blockWidth = Math.Min(blockSize, order - j); 
                        // The off-diagonal panel is multiplied on the left by the already-inverted
                        // leading part, then solved on the right by the diagonal block with -1.
                        // The diagonal block is inverted last, because the solve needs it in its
                        // original form.
                        blas.TriangularMultiplyInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.None, diagonal, 
                            j, blockWidth, Complex<A>.One, matrix, matrix.From(0, j)); 
                        blas.TriangularSolveInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, TransposeOperation.None, diagonal, 
                            j, blockWidth, Operations<Complex<A>>.Negate(Complex<A>.One), matrix.From(j, j), matrix.From(0, j)); 
                        GenericLapackRoutines<A>.O(MatrixTriangle.Upper, diagonal, blockWidth, matrix.From(j, j), out info); 
                    } 
                } 
                else 
                { 
                    // For the lower case the loop starts at the last block boundary that is a
                    // multiple of blockSize. With order = 10 and blockSize = 4, lastStart - 1 is
                    // 8, so j runs 8, 4, 0, which gives blocks of width 2, 4 and 4.
                    lastStart = ((order - 1) / blockSize) * blockSize + 1; 
                    for (j = lastStart - 1; j >= 0; j -= blockSize) 
                    { 
                        blockWidth = Math.Min(blockSize, order - j); 
                        if (j + blockWidth < order) 
                        { 
                            blas.TriangularMultiplyInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.None, diagonal, 
                                order - j - blockWidth, blockWidth, Complex<A>.One, matrix.From(j + blockWidth, j + blockWidth), matrix.From(j + blockWidth, j)); 
                            blas.TriangularSolveInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.None, diagonal, 
                                order - j - blockWidth, blockWidth, Operations<Complex<A>>.Negate(Complex<A>.One), matrix.From(j, j), matrix.From(j + blockWidth, j)); 
                        } 
                        GenericLapackRoutines<A>.O(MatrixTriangle.Lower, diagonal, blockWidth, matrix.From(j, j), out info); 
                    } 
                } 
            } 
        }
        public static void O(char jobType, int order, Array2D<Complex<A>> schur, Array2D<Complex<A>> vectors,  
            int from, int to, out int info) 
        {
            info = 0; 
            bool updateVectors = false; 
            int j = 0, offset1 = 0, offset2 = 0, step = 0; 
            A cosine = Operations<A>.Zero; 
            Complex<A> sine = Complex<A>.Zero, t11 = Complex<A>.Zero, t22 = Complex<A>.Zero, temp = Complex<A>.Zero; 
            int schurLeadingDimension = schur.LeadingDimension; 
            int vectorsLeadingDimension = vectors.LeadingDimension; 
            info = 0; 
            updateVectors = jobType == 'V'; 
            if (jobType != 'N' && !updateVectors) info = -1; 
            else if (order < 0) info = -2; 
            else if (schurLeadingDimension < Math.Max(1, order)) info = -4; 
            else if (vectorsLeadingDimension < 1 || (updateVectors && vectorsLeadingDimension < Math.Max(1, order))) info = -6; 
            else if (from < 1 || from > order) info = -7; 
            else if (to < 1 || to > order) info = -8; 
            if (info != 0) 
            { 
                CoreImplementations<A>.Blas.XERBLA("ZTREXC", -info); 
                return; 
            } 
            // An order of 1 or equal positions leaves nothing to move.
            if (order == 1 || from == to) return; 
            if (from < to) 
            { 
                offset1 = 0; 
                offset2 = -1; 
                step = 1; 
            } 
            else 
            { 
                offset1 = -1; 
                offset2 = 0; 
                step = -1; 
            } 
            // Each pass swaps adjacent diagonal entries j and j+1 with a plane rotation, so the
            // eigenvalue travels one step per pass. Moving forward, j runs from from-1 to to-2.
            // Moving backward, it runs from from-2 down to to-1.
            for (j = from + offset1 - 1; step > 0 ? j <= to + offset2 - 1 : j >= to + offset2 - 1; j += step) 
            { 
                t11 = schur[j, j]; 
                t22 = schur[j + 1, j + 1]; 
                // The rotation is chosen to zero the (j+1, j) entry after the swap. It is built
                // from the coupling entry and the difference of the two eigenvalues.
                GenericLapackRoutines<A>.O(schur[j, j + 1], Operations<Complex<A>>.Subtract(t22, t11), out cosine, out sine, out temp); 
                // The rotation is applied to the rows right of the 2x2 block and to the columns
                // above it. The block's own diagonal is then swapped directly, so the matrix stays
                // upper triangular.
                if (j + 3 <= order) 
                    GenericLapackRoutines<A>.ZROT(order - j - 2, schur.RowFrom(j, j + 2), schur.RowFrom(j + 1, j + 2), cosine, sine); 
                // Columns use the conjugated sine, so the rows and columns together form a unitary
                // similarity transform.
                GenericLapackRoutines<A>.ZROT(j, schur.Column(j), schur.Column(j + 1), cosine, Complex<A>.Conjugate(sine)); 
                schur[j, j] = t22; 
                schur[j + 1, j + 1] = t11; 
                if (updateVectors) 
                { 
                    GenericLapackRoutines<A>.ZROT(order, vectors.Column(j), vectors.Column(j + 1), cosine, Complex<A>.Conjugate(sine)); 
                } 
            } 
        }


    }
}
