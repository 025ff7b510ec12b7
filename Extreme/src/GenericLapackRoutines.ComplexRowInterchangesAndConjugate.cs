namespace Extreme {
    using Extreme.Collections;
    using Extreme.Mathematics;

    internal partial class GenericLapackRoutines<A> {

        /// <summary>
        /// Row interchanges for a complex matrix. firstRow, lastRow and the pivot entries are
        /// 1-based. Columns are swapped in blocks of 32, then the leftover columns.
        /// </summary>
        public static void O(int columnCount, Array2D<Complex<A>> matrix, int firstRow, int lastRow, Array1D<int> pivots, int increment) {
            int row = 0;
            int start = 0;
            int end = 0;
            int step = 0;
            int pivotRow = 0;
            int pivotIndex = 0;
            int startIndex = 0;
            int column = 0;
            int blockEnd = 0;
            ArraySlice<Complex<A>> rowSlice;
            if (increment > 0) {
                startIndex = firstRow;
                start = firstRow;
                end = lastRow;
                step = 1;
            } else if (increment < 0) {
                // For a negative increment, pivots are read from the far end. For example,
                // lastRow=5 and increment=-1 gives (1-5)(-1)+1 = 5, so reading starts at
                // pivots[4].
                startIndex = (1 - lastRow) * increment + 1;
                start = lastRow;
                end = firstRow;
                step = -1;
            } else {
                // A zero increment leaves the matrix unchanged.
                return;
            }
            // This rounds down to a multiple of 32. For example, 70 columns gives 64 blocked
            // columns and 6 leftover.
            blockEnd = columnCount / 32 * 32;
            if (blockEnd != 0) {
                for (column = 0; column < blockEnd; column += 32) {
                    pivotIndex = startIndex - 1;
                    row = start - 1;
                    // This visits 1-based rows start..end inclusive, in the order given by step.
                    for (; !(step > 0 ? row > end - 1 : row < end - 1); pivotIndex += increment, row += step) {
                        rowSlice = matrix.Row(row);
                        pivotRow = (pivots[pivotIndex] - 1);
                        if (pivotRow != row) {
                            ArrayKernels.AB<Complex<A>>(32 - column + column, rowSlice.From(column), matrix.RowFrom(pivotRow, column));
                        }
                    }
                }
            }
            if (blockEnd != columnCount) {
                // blockEnd-1 is the first leftover column, so with 70 columns the count is 70-65+1
                // = 6.
                ++blockEnd;
                pivotIndex = startIndex - 1;
                row = start - 1;
                for (; !(step > 0 ? row > end - 1 : row < end - 1); pivotIndex += increment, row += step) {
                    rowSlice = matrix.Row(row);
                    pivotRow = (pivots[pivotIndex] - 1);
                    if (pivotRow != row) {
                        ArrayKernels.AB<Complex<A>>(columnCount - blockEnd + 1, rowSlice.From(blockEnd - 1), matrix.RowFrom(pivotRow, blockEnd - 1));
                    }
                }
            }
        }

        public static void O(int length, ArraySlice<Complex<A>> vector) {
            int index = 0;
            int offset = 0;
            Array1D<Complex<A>> elements = vector.AsArray1D();
            int stride = vector.Stride;
            if (stride == 1) {
                for (index = 0; index < length; ++index) {
                    elements[index] = Complex<A>.Conjugate(elements[index]);
                }
            } else {
                offset = 0;
                // With a negative stride, the walk starts at the far end. For example, length 4
                // and stride -2 visit offsets 6, 4, 2, 0.
                if (stride < 0) offset = (1 - length) * stride;
                for (index = 0; index < length; ++index, offset += stride) {
                    elements[offset] = Complex<A>.Conjugate(elements[offset]);
                }
            }
        }
    }
}
