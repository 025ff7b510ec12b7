using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// Provides managed implementations of the factorization, solve and inverse
    /// routines for symmetric indefinite matrices.
    /// </summary>
    /// <typeparam name="A">The type of the numerical element.</typeparam>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// Managed implementation of the blocked symmetric indefinite factorization.
        /// </summary>
        public static void Sytrf(MatrixTriangle triangle, int order, Array2D<A> matrix, Array1D<int> pivots, Array1D<A> work, int workLength,
            out int info)
        {
            info = 0;
            bool workQuery = default(bool);
            bool upper = default(bool);
            int stepInfo = 0;
            int requiredWork = 0;
            int j = 0;
            int index = 0;
            int blockSize = 0;
            int ldWork = 0;
            int optimalWork = 0;
            int panelSize = 0;
            int minPanelSize = 0;
            int leadingDimension = matrix.LeadingDimension;
            info = 0;
            upper = triangle == MatrixTriangle.Upper;
            workQuery = workLength == -1;
            if (!(upper || triangle == MatrixTriangle.Lower))
                info = -1;
            else if (!(order >= 0))
                info = -2;
            else if (!(leadingDimension >= Math.Max(1, order)))
                info = -4;
            else if (!(workLength >= 1 || workQuery))
                info = -7;
            if (info == 0)
            {
                // The blocking query returns the panel width; the optimal workspace is one panel
                // of order rows, e.g. order 1000 and panel 64 give 64000 elements.
                panelSize = GenericLapackRoutines<A>.Ilaenv(1, "DSYTRF", ManagedLapack.ToLapackChar(triangle).ToString(), order, -1, -1, -1);
                optimalWork = order * panelSize;
                work[0] = Operations<A>.FromInt32(optimalWork);
            }
            if (!(info == 0))
            {
                CoreImplementations<A>.Blas.XERBLA("DSYTRF", -info);
                return;
            }
            // A workspace query (workLength of -1) stops after reporting the optimal size in
            // work[0], without touching the matrix.
            if (!(!workQuery))
                return;
            minPanelSize = 2;
            ldWork = order;
            if (panelSize > 1 && panelSize < order)
            {
                requiredWork = ldWork * panelSize;
                if (workLength < requiredWork)
                {
                    // When the caller's workspace is short, the panel shrinks to as many full
                    // columns of ldWork rows as fit, and at least one.
                    panelSize = Math.Max(workLength / ldWork, 1);
                    // The second query gives the smallest panel worth blocking; it is never taken
                    // below 2, so a 2 by 2 pivot always fits in a panel.
                    minPanelSize = Math.Max(2, GenericLapackRoutines<A>.Ilaenv(2, "DSYTRF", ManagedLapack.ToLapackChar(triangle).ToString(), order, -1, -1, -1
                    ));
                }
            }
            else
                requiredWork = 1;
            // A panel below the minimum, or one that covers the whole matrix, means the unblocked
            // routine factors everything in one pass.
            if (panelSize < minPanelSize)
                panelSize = order;
            if (upper)
            {
                // The upper case works from the last column back toward the first, so index is the
                // last column not yet factored.
                index = order - 1;
                while (index + 1 >= 1)
                {
                    // While more columns than one panel remain, the blocked step factors a panel
                    // and reports how many columns it finished, which may be one less than
                    // panelSize so that a 2 by 2 pivot is never split.
                    if (!(index + 1 <= panelSize))
                    {
                        GenericLapackRoutines<A>.DLASYF(triangle, index + 1, panelSize, out blockSize, matrix, pivots, work.AsArray2DFrom(0, ldWork), out stepInfo);
                    }
                    else
                    {
                        // The remaining leading columns fit in one panel and are finished by the
                        // unblocked routine, which ends the loop.
                        GenericLapackRoutines<A>.DSYTF2(triangle, index + 1, matrix, pivots, out stepInfo);
                        blockSize = index + 1;
                    }
                    // Only the first singular diagonal is recorded; later zero pivots do not
                    // overwrite info. In the upper case the step works on the leading block, so
                    // its index is already global.
                    if (!(info != 0 || !(stepInfo > 0)))
                        info = stepInfo;
                    index -= blockSize;
                }
            }
            else
            {
                index = 0;
                while (index + 1 <= order)
                {
                    if (index < order - panelSize)
                    {
                        // The lower case factors the trailing submatrix starting at (index,
                        // index), so step results and pivots are relative to that offset.
                        GenericLapackRoutines<A>.DLASYF(triangle, order - index, panelSize, out blockSize, matrix.From(index, index), pivots.From(index), work.AsArray2DFrom(0, ldWork), out stepInfo
                        );
                    }
                    else
                    {
                        GenericLapackRoutines<A>.DSYTF2(triangle, order - index, matrix.From(index, index), pivots.From(index), out stepInfo);
                        blockSize = order - index;
                    }
                    if (!(info != 0 || !(stepInfo > 0)))
                        info = stepInfo + index;
                    // Pivot entries from the submatrix are 1-based and local; positive ones (1 by
                    // 1) are raised by index and negative ones (2 by 2) lowered, which keeps the
                    // sign as the block-type flag. For example local -3 at offset 10 becomes -13.
                    for (j = index; j < index + blockSize; j++)
                    {
                        if (!(pivots[j] <= 0))
                            pivots[j] += index;
                        else
                            pivots[j] -= index;
                    }
                    index += blockSize;
                }
            }
            // work[0] is written again because the factorization used the workspace and overwrote
            // the earlier value.
            work[0] = Operations<A>.FromInt32(optimalWork);
        }
        /// <summary>
        /// Managed implementation of the solve using a symmetric indefinite factorization.
        /// </summary>
        public static void Sytrs(MatrixTriangle triangle, int order, int rhsCount, Array2D<A> factor, Array1D<int> pivots,
            Array2D<A> rhs, out int info)
        {
            info = 0;
            bool upper = default(bool);
            int j = 0;
            int index = 0;
            int pivot = 0;
            var scaledSecond = Operations<A>.Zero;
            var scaledFirst = Operations<A>.Zero;
            var offDiagonal = Operations<A>.Zero;
            var secondValue = Operations<A>.Zero;
            var firstValue = Operations<A>.Zero;
            var denominator = Operations<A>.Zero;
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
                CoreImplementations<A>.Blas.XERBLA("DSYTRS", -info);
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
                            CoreImplementations<A>.Blas.Swap(rhsCount, rhs.Row(index), rhs.Row(pivot));
                        // Removing this row's contribution from the rows above it must happen
                        // after the swap and before the scaling by the diagonal.
                        CoreImplementations<A>.Blas.RankUpdate(index, rhsCount, Operations<A>.Negate(Operations<A>.One), (ArraySlice<A>)factor.Column(index
                        ), rhs.Row(index), rhs.From(0, 0));
                        CoreImplementations<A>.Blas.MultiplyInPlace(rhsCount, Operations<A>.Divide(Operations<A>.One, factor[index, index]), rhs.Row(
                            index));
                        index--;
                    }
                    else
                    {
                        // A negative entry marks a 2 by 2 block taking rows index-1 and index; the
                        // row to swap is -pivot minus one, and it goes with row index-1.
                        pivot = -pivots[index] - 1;
                        if (!(pivot + 1 == index))
                            CoreImplementations<A>.Blas.Swap(rhsCount, rhs.Row(index - 1), rhs.Row(pivot));
                        CoreImplementations<A>.Blas.RankUpdate(index + -1, rhsCount, Operations<A>.Negate(Operations<A>.One), (ArraySlice
                            <A>)factor.Column(index), rhs.Row(index), rhs.From(0, 0));
                        CoreImplementations<A>.Blas.RankUpdate(index + -1, rhsCount, Operations<A>.Negate(Operations<A>.One), (ArraySlice
                            <A>)factor.Column(index - 1), rhs.Row(index - 1), rhs.From(0, 0));
                        // The 2 by 2 block is inverted by dividing everything by the off-diagonal
                        // first, which keeps the numbers in range. With d1 and d2 the scaled
                        // diagonals, the result is ((d2*b1 - b2), (d1*b2 - b1)) over (d1*d2 - 1),
                        // each b also divided by the off-diagonal.
                        offDiagonal = factor[index - 1, index];
                        scaledFirst = Operations<A>.Divide(factor[index - 1, index - 1], offDiagonal);
                        scaledSecond = Operations<A>.Divide(factor[index, index], offDiagonal);
                        denominator = Operations<A>.Subtract(Operations<A>.Multiply(scaledFirst, scaledSecond), Operations<A>.One);
                        for (j = 0; j < rhsCount; j++)
                        {
                            firstValue = Operations<A>.Divide(rhs[index - 1, j], offDiagonal);
                            secondValue = Operations<A>.Divide(rhs[index, j], offDiagonal);
                            rhs[index - 1, j] = Operations<A>.Divide(Operations<A>.Subtract(Operations<A>.Multiply(scaledSecond, firstValue), secondValue), denominator
                            );
                            rhs[index, j] = Operations<A>.Divide(Operations<A>.Subtract(Operations<A>.Multiply(scaledFirst, secondValue), firstValue), denominator
                            );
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
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, index, rhsCount, Operations<A>.Negate(Operations<A>.One), rhs, (ArraySlice<A>)factor.Column(index), Operations<A>.One, rhs.Row(index)
                        );
                        pivot = pivots[index] - 1;
                        if (!(pivot == index))
                            CoreImplementations<A>.Blas.Swap(rhsCount, rhs.Row(index), rhs.Row(pivot));
                        index++;
                    }
                    else
                    {
                        // For a 2 by 2 block both rows are updated from the rows above before the
                        // swap, and the swap uses the pivot entry stored at the first of the two
                        // rows.
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, index, rhsCount, Operations<A>.Negate(Operations<A>.One), rhs, (ArraySlice<A>)factor.Column(index), Operations<A>.One, rhs.Row(index)
                        );
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, index, rhsCount, Operations<A>.Negate(Operations<A>.One), rhs, (ArraySlice<A>)factor.Column(index + 1), Operations<A>.One, rhs.Row(index + 1)
                        );
                        pivot = -pivots[index] - 1;
                        if (!(pivot == index))
                            CoreImplementations<A>.Blas.Swap(rhsCount, rhs.Row(index), rhs.Row(pivot));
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
                            CoreImplementations<A>.Blas.Swap(rhsCount, rhs.Row(index), rhs.Row(pivot));
                        // The last row has no rows below it, so the update is skipped.
                        if (!(index + 1 >= order))
                            CoreImplementations<A>.Blas.RankUpdate(order - index - 1, rhsCount, Operations<A>.Negate(Operations<A>.One)
                                , (ArraySlice<A>)factor.ColumnFrom(index + 1, index), rhs.Row(index), rhs.From(index + 1, 0));
                        CoreImplementations<A>.Blas.MultiplyInPlace(rhsCount, Operations<A>.Divide(Operations<A>.One, factor[index, index]), rhs.Row(
                            index));
                        index++;
                    }
                    else
                    {
                        pivot = -pivots[index] - 1;
                        // For a 2 by 2 block in the lower case, the interchange goes with the
                        // second row, index+1.
                        if (!(pivot + 1 == index + 2))
                            CoreImplementations<A>.Blas.Swap(rhsCount, rhs.Row(index + 1), rhs.Row(pivot));
                        // The update of the rows below is needed only when at least one row lies
                        // below the 2 by 2 block.
                        if (!(index + 1 >= order - 1))
                        {
                            CoreImplementations<A>.Blas.RankUpdate(order - index - 2, rhsCount, Operations
                                <A>.Negate(Operations<A>.One), (ArraySlice<A>)factor.ColumnFrom(index + 2, index), rhs.Row(index), rhs
                                .From(index + 2, 0));
                            CoreImplementations<A>.Blas.RankUpdate(order - index - 2, rhsCount, Operations
                                <A>.Negate(Operations<A>.One), (ArraySlice<A>)factor.ColumnFrom(index + 2, index + 1), rhs.Row(
                                    index + 1), rhs.From(index + 2, 0));
                        }
                        offDiagonal = factor[index + 1, index];
                        scaledFirst = Operations<A>.Divide(factor[index, index], offDiagonal);
                        scaledSecond = Operations<A>.Divide(factor[index + 1, index + 1], offDiagonal);
                        denominator = Operations<A>.Subtract(Operations<A>.Multiply(scaledFirst, scaledSecond), Operations<A>.One);
                        for (j = 0; j < rhsCount; j++)
                        {
                            firstValue = Operations<A>.Divide(rhs[index, j], offDiagonal);
                            secondValue = Operations<A>.Divide(rhs[index + 1, j], offDiagonal);
                            rhs[index, j] = Operations<A>.Divide(Operations<A>.Subtract(Operations<A>.Multiply(scaledSecond, firstValue), secondValue), denominator
                            );
                            rhs[index + 1, j] = Operations<A>.Divide(Operations<A>.Subtract(Operations<A>.Multiply(scaledFirst, secondValue), firstValue
                                ), denominator);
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
                            CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, order - index -
                                1, rhsCount, Operations<A>.Negate(Operations
                                <A>.One), rhs.From(index + 1, 0), (ArraySlice<A>)factor.ColumnFrom(index + 1
                                , index), Operations<A>.One, rhs.Row(index));
                        pivot = pivots[index] - 1;
                        if (!(pivot == index))
                            CoreImplementations<A>.Blas.Swap(rhsCount, rhs.Row(index), rhs.Row(pivot));
                        index--;
                    }
                    else
                    {
                        // For a 2 by 2 block the loop stands on its second row, so rows index and
                        // index-1 are both updated from the rows below it.
                        if (!(index + 1 >= order))
                        {
                            CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, order - index -
                                1, rhsCount, Operations
                                <A>.Negate(Operations<A>.One), rhs.From(index + 1, 0), (ArraySlice
                                <A>)factor.ColumnFrom(index + 1, index), Operations
                                <A>.One, rhs.Row(index));
                            CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, order - index -
                                1, rhsCount, Operations
                                <A>.Negate(Operations<A>.One), rhs.From(index + 1, 0), (ArraySlice
                                <A>)factor.ColumnFrom(index + 1, index - 1), Operations
                                <A>.One, rhs.Row(index - 1));
                        }
                        pivot = -pivots[index] - 1;
                        if (!(pivot == index))
                            CoreImplementations<A>.Blas.Swap(rhsCount, rhs.Row(index), rhs.Row(pivot));
                        index += -2;
                    }
                }
            }
        }
        /// <summary>
        /// Managed implementation of the inverse using a symmetric indefinite factorization.
        /// </summary>
        public static void Sytri(MatrixTriangle triangle, int order, Array2D<A> matrix, Array1D<int> pivots, Array1D<A> work,
            out int info)
        {
            info = 0;
            bool upper = default(bool);
            int index = 0;
            int pivot = 0;
            int step = 0;
            var scaledFirst = Operations<A>.Zero;
            var scaledOffDiagonal = Operations<A>.Zero;
            var scaledSecond = Operations<A>.Zero;
            var denominator = Operations<A>.Zero;
            var magnitude = Operations<A>.Zero;
            var temp = Operations<A>.Zero;
            int leadingDimension = matrix.LeadingDimension;
            info = 0;
            upper = triangle == MatrixTriangle.Upper;
            if (!(upper || triangle == MatrixTriangle.Lower))
                info = -1;
            else if (!(order >= 0))
                info = -2;
            else if (!(leadingDimension >= Math.Max(1, order)))
                info = -4;
            if (!(info == 0))
            {
                CoreImplementations<A>.Blas.XERBLA("DSYTRI", -info);
                return;
            }
            // Before inverting, any 1 by 1 block with an exact zero on the diagonal ends the
            // routine, with info set to that 1-based column to mark the matrix as singular. 2 by 2
            // blocks are not checked here.
            if (!(order == 0))
            {
                if (upper)
                {
                    info = order;
                    while (info >= 1)
                    {
                        if (pivots[info - 1] > 0 && Operations<A>.EqualTo(matrix[info - 1, info - 1], Operations
                                <A>.Zero))
                            return;
                        info = info - 1;
                    }
                }
                else
                {
                    info = 1;
                    while (info <= order)
                    {
                        if (pivots[info - 1] > 0 && Operations<A>.EqualTo(matrix[info - 1, info - 1], Operations
                                <A>.Zero))
                            return;
                        info = info + 1;
                    }
                }
                // From here on info stays zero on success, and the factor is overwritten in place
                // by the inverse in the same triangle.
                info = 0;
                if (upper)
                {
                    // The upper inverse grows from the top-left corner: column index is finished
                    // from the inverse of the leading block, which is already done.
                    index = 0;
                    while (index + 1 <= order)
                    {
                        if (!(pivots[index] <= 0))
                        {
                            matrix[index, index] = Operations<A>.Divide(Operations<A>.One, matrix[index, index]);
                            if (!(index + 1 <= 1))
                            {
                                // work keeps the old column, so the symmetric product can write
                                // the new column while the old one is still used for the diagonal
                                // correction.
                                CoreImplementations<A>.Blas.Copy(index, (ArraySlice<A>)matrix.Column(index), (ArraySlice<A>)work);
                                CoreImplementations<A>.Blas.SymmetricMultiplyAndAddInPlace(triangle, index, Operations
                                    <A>.Negate(Operations<A>.One), matrix, (ArraySlice<A>)work, Operations
                                    <A>.Zero, (ArraySlice<A>)matrix.Column(index));
                                matrix[index, index] = Operations<A>.Subtract(matrix[index, index], CoreImplementations<A>.Blas.DotProduct(index, (ArraySlice
                                    <A>)work, (ArraySlice<A>)matrix.Column(index)));
                            }
                            step = 1;
                        }
                        else
                        {
                            // The 2 by 2 diagonal block is inverted after scaling by the absolute
                            // value of the off-diagonal. For example diagonals 4 and 1 with
                            // off-diagonal 2 give scaled values 2 and 0.5, a denominator of
                            // 2*(1-1) = 0, and the block is singular.
                            magnitude = Operations<A>.Abs(matrix[index, index + 1]);
                            scaledFirst = Operations<A>.Divide(matrix[index, index], magnitude);
                            scaledSecond = Operations<A>.Divide(matrix[index + 1, index + 1], magnitude
                            );
                            scaledOffDiagonal = Operations<A>.Divide(matrix[index, index + 1], magnitude
                            );
                            denominator = Operations<A>.Multiply(magnitude, Operations
                                <A>.Subtract(Operations<A>.Multiply(scaledFirst, scaledSecond), Operations<A>.One));
                            matrix[index, index] = Operations<A>.Divide(scaledSecond, denominator);
                            matrix[index + 1, index + 1] = Operations<A>.Divide(scaledFirst, denominator
                            );
                            matrix[index, index + 1] = Operations<A>.Negate(Operations
                                <A>.Divide(scaledOffDiagonal, denominator));
                            if (!(index + 1 <= 1))
                            {
                                CoreImplementations<A>.Blas.Copy(index, (ArraySlice<A>)matrix.Column(index), (ArraySlice<A>)work);
                                CoreImplementations<A>.Blas.SymmetricMultiplyAndAddInPlace(triangle, index, Operations
                                    <A>.Negate(Operations<A>.One), matrix, (ArraySlice<A>)work, Operations
                                    <A>.Zero, (ArraySlice<A>)matrix.Column(index));
                                matrix[index, index] = Operations<A>.Subtract(matrix[index, index], CoreImplementations<A>.Blas.DotProduct(index, (ArraySlice
                                    <A>)work, (ArraySlice<A>)matrix.Column(index)));
                                matrix[index, index + 1] = Operations<A>.Subtract(matrix[index, index + 1], CoreImplementations
                                    <A>.Blas.DotProduct(index, (ArraySlice<A>)matrix.Column(index), (ArraySlice
                                        <A>)matrix.Column(index + 1)));
                                CoreImplementations<A>.Blas.Copy(index, (ArraySlice<A>)matrix.Column(index + 1), (ArraySlice<A>)work);
                                CoreImplementations<A>.Blas.SymmetricMultiplyAndAddInPlace(triangle, index, Operations
                                    <A>.Negate(Operations<A>.One), matrix, (ArraySlice<A>)work, Operations
                                    <A>.Zero, (ArraySlice<A>)matrix.Column(index + 1));
                                matrix[index + 1, index + 1] = Operations<A>.Subtract(matrix[index + 1, index + 1], CoreImplementations
                                    <A>.Blas.DotProduct(index, (ArraySlice<A>)work, (ArraySlice<A>)matrix.Column(index +
                                                                                                     1)));
                            }
                            step = 2;
                        }
                        // A 1 by 1 entry and a 2 by 2 entry both give the swap row through the
                        // absolute value; for a 2 by 2 block the entry at the first column is
                        // read.
                        pivot = System.Math.Abs(pivots[index]) - 1;
                        if (!(pivot == index))
                        {
                            // The symmetric interchange is applied to the stored triangle only:
                            // the leading part of both columns, the part between the two rows,
                            // where a column slice is swapped with a row slice, and then the two
                            // diagonals.
                            CoreImplementations<A>.Blas.Swap(pivot, (ArraySlice<A>)matrix.Column(index), (ArraySlice<A>)matrix.Column(
                                pivot));
                            CoreImplementations<A>.Blas.Swap(index - pivot - 1, (ArraySlice<A>)matrix.ColumnFrom(pivot + 1, index), matrix.RowFrom(pivot, pivot + 1)
                            );
                            temp = matrix[index, index];
                            matrix[index, index] = matrix[pivot, pivot];
                            matrix[pivot, pivot] = temp;
                            // In a 2 by 2 block, the coupling entry next to the swapped column
                            // also moves, to keep the block's off-diagonal in line.
                            if (step == 2)
                            {
                                temp = matrix[index, index + 1];
                                matrix[index, index + 1] = matrix[pivot, index + 1];
                                matrix[pivot, index + 1] = temp;
                            }
                        }
                        index += step;
                    }
                }
                else
                {
                    // The lower inverse grows from the bottom-right corner, because each column
                    // needs the inverse of the trailing block after it.
                    index = order - 1;
                    while (index + 1 >= 1)
                    {
                        if (!(pivots[index] <= 0))
                        {
                            matrix[index, index] = Operations<A>.Divide(Operations<A>.One, matrix[index, index]);
                            if (!(index + 1 >= order))
                            {
                                CoreImplementations<A>.Blas.Copy(order - index - 1, (ArraySlice<A>)matrix.ColumnFrom(index + 1, index), (ArraySlice
                                    <A>)work);
                                CoreImplementations<A>.Blas.SymmetricMultiplyAndAddInPlace(triangle, order - index - 1, Operations
                                    <A>.Negate(Operations<A>.One), matrix.From(index + 1, index + 1), (ArraySlice
                                    <A>)work, Operations<A>.Zero, (ArraySlice<A>)matrix.ColumnFrom(index + 1, index));
                                matrix[index, index] = Operations<A>.Subtract(matrix[index, index], CoreImplementations<A>.Blas.DotProduct(order - index - 1, (
                                    ArraySlice<A>)work, (ArraySlice<A>)matrix.ColumnFrom(index + 1, index)));
                            }
                            step = 1;
                        }
                        else
                        {
                            // Here the loop stands on the second column of the 2 by 2 block, so
                            // the block spans index-1 and index.
                            magnitude = Operations<A>.Abs(matrix[index, index - 1]);
                            scaledFirst = Operations<A>.Divide(matrix[index - 1, index - 1], magnitude);
                            scaledSecond = Operations<A>.Divide(matrix[index, index], magnitude);
                            scaledOffDiagonal = Operations<A>.Divide(matrix[index, index - 1], magnitude
                            );
                            denominator = Operations<A>.Multiply(magnitude, Operations
                                <A>.Subtract(Operations<A>.Multiply(scaledFirst, scaledSecond), Operations<A>.One));
                            matrix[index - 1, index - 1] = Operations<A>.Divide(scaledSecond, denominator);
                            matrix[index, index] = Operations<A>.Divide(scaledFirst, denominator);
                            matrix[index, index - 1] = Operations<A>.Negate(Operations
                                <A>.Divide(scaledOffDiagonal, denominator));
                            if (!(index + 1 >= order))
                            {
                                CoreImplementations<A>.Blas.Copy(order - index - 1, (ArraySlice<A>)matrix.ColumnFrom(index + 1, index), (ArraySlice
                                    <A>)work);
                                CoreImplementations<A>.Blas.SymmetricMultiplyAndAddInPlace(triangle, order - index - 1, Operations
                                    <A>.Negate(Operations<A>.One), matrix.From(index + 1, index + 1), (ArraySlice
                                    <A>)work, Operations<A>.Zero, (ArraySlice<A>)matrix.ColumnFrom(index + 1, index));
                                matrix[index, index] = Operations<A>.Subtract(matrix[index, index], CoreImplementations<A>.Blas.DotProduct(order - index - 1, (
                                    ArraySlice<A>)work, (ArraySlice<A>)matrix.ColumnFrom(index + 1, index)));
                                matrix[index, index - 1] = Operations<A>.Subtract(matrix[index, index - 1], CoreImplementations
                                    <A>.Blas.DotProduct(order - index - 1, (ArraySlice<A>)matrix.ColumnFrom(index + 1, index), (ArraySlice
                                        <A>)matrix.ColumnFrom(index + 1, index - 1)));
                                CoreImplementations<A>.Blas.Copy(order - index - 1, (ArraySlice<A>)matrix.ColumnFrom(index + 1, index - 1), (ArraySlice
                                    <A>)work);
                                CoreImplementations<A>.Blas.SymmetricMultiplyAndAddInPlace(triangle, order - index - 1, Operations
                                    <A>.Negate(Operations<A>.One), matrix.From(index + 1, index + 1), (ArraySlice
                                    <A>)work, Operations<A>.Zero, (ArraySlice<A>)matrix.ColumnFrom(index + 1, index - 1));
                                matrix[index - 1, index - 1] = Operations<A>.Subtract(matrix[index - 1, index - 1], CoreImplementations
                                    <A>.Blas.DotProduct(order - index - 1, (ArraySlice<A>)work, (ArraySlice
                                        <A>)matrix.ColumnFrom(index + 1, index - 1)));
                            }
                            step = 2;
                        }
                        pivot = System.Math.Abs(pivots[index]) - 1;
                        if (!(pivot == index))
                        {
                            // The part below the pivot row exists only when pivot is not the last
                            // row.
                            if (!(pivot + 1 >= order))
                                CoreImplementations<A>.Blas.Swap(order - pivot - 1, (ArraySlice<A>)matrix.ColumnFrom(pivot + 1, index), (ArraySlice
                                    <A>)matrix.ColumnFrom(pivot + 1, pivot));
                            // The span between the two rows is swapped as a column slice against a
                            // row slice, since only the lower triangle is stored.
                            CoreImplementations<A>.Blas.Swap(pivot - index - 1, (ArraySlice<A>)matrix.ColumnFrom(index + 1, index), matrix.RowFrom(pivot, index + 1)
                            );
                            temp = matrix[index, index];
                            matrix[index, index] = matrix[pivot, pivot];
                            matrix[pivot, pivot] = temp;
                            if (step == 2)
                            {
                                temp = matrix[index, index - 1];
                                matrix[index, index - 1] = matrix[pivot, index - 1];
                                matrix[pivot, index - 1] = temp;
                            }
                        }
                        index -= step;
                    }
                }
            }
        }
    } // End of GenericLapackRoutines<A>
}
