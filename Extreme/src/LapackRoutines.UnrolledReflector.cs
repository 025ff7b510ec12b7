namespace Extreme
{
    using Collections;
    using Mathematics;


    partial class LapackRoutines
    {
        /// <summary>
        /// Applies H = I - tau * v * v' to the matrix in place. With side Left, H (of order rows)
        /// multiplies from the left, so every column j becomes c - tau * (v'c) * v; with side
        /// Right, H (of order columns) multiplies from the right, so every row r becomes r - tau *
        /// (r v) * v'. The vector must hold at least the order of H entries, and the matrix is
        /// overwritten. Orders one to ten are unrolled here; every other order goes to the overload
        /// that takes an ArraySlice, which also receives the work array.
        /// </summary>
        public static void O(MatrixOperationSide side, int rows, int columns,
            Array1D<double> vector, double tau, Array2D<double> matrix, Array1D<double> work)
        {
            int index = 0; double sum = 0, tv0 = 0, tv9 = 0, tv1 = 0, tv2 = 0, tv3 = 0,
                tv4 = 0, tv5 = 0, tv6 = 0, tv7 = 0, tv8 = 0, v0 = 0, v9 = 0, v1 = 0,
                v2 = 0, v3 = 0, v4 = 0, v5 = 0, v6 = 0, v7 = 0, v8 = 0;
            // A zero tau makes H the identity, so the matrix is returned unchanged and neither the
            // vector nor the work array is read.
            if (tau == 0) { return; }
            if (side == MatrixOperationSide.Left)
            {
                // For order one, H reduces to the scalar 1 - tau * v0 * v0, so the single row is
                // scaled by it in one call instead of taking a dot product per column. For
                // example, v0 = 1 and tau = 2 give a factor of -1, which flips the sign of the
                // row.
                if (rows == 1) { tv0 = 1 - tau * vector[0] * vector[0]; ArrayKernels.O(columns, tv0, matrix.Row(0)); }
                else if (rows == 2)
                {
                    // Each tau * v[i] is computed once before the loop, so each update inside it
                    // costs one multiply and one subtract per element.
                    v0 = vector[0]; tv0 = tau * v0; v1 = vector[1]; tv1 = tau * v1; index = 0;
                    while (index < columns)
                    {
                        // This is the dot product of v with the current column, and it must be
                        // finished before any entry of that column is written, since every updated
                        // entry depends on the old values of all the others. For example, v = (1,
                        // 1), tau = 1 and a column (3, 5) give sum = 8 and the new column (-5,
                        // -3).
                        sum = v0 * matrix[0, index] + v1 * matrix[1, index];
                        // The same sum is reused for every row of this column; the update is the
                        // column minus sum times tau * v.
                        matrix[0, index] = matrix[0, index] - sum * tv0;
                        matrix[1, index] = matrix[1, index] - sum * tv1;
                        index++;
                    }
                }
                else if (rows == 3)
                {
                    // From here on each order repeats the two-row pattern with one more term, so a
                    // change to one order has to be made in every order, Left and Right, to keep
                    // the results identical.
                    v0 = vector[0]; tv0 = tau * v0; v1 = vector[1]; tv1 = tau * v1; v2 = vector[2]; tv2 = tau * v2; index = 0;
                    while (index < columns)
                    {
                        sum = v0 * matrix[0, index] + v1 * matrix[1, index] + v2 * matrix[2, index];
                        matrix[0, index] = matrix[0, index] - sum * tv0; matrix[1, index] = matrix[1, index] - sum * tv1;
                        matrix[2, index] = matrix[2, index] - sum * tv2;
                        index++;
                    }
                }
                else if (rows == 4)
                {
                    v0 = vector[0]; tv0 = tau * v0; v1 = vector[1]; tv1 = tau * v1; v2 = vector[2]; tv2 = tau * v2; v3 = vector[3]; tv3 = tau * v3; index = 0;
                    while (index < columns)
                    {
                        sum = v0 * matrix[0, index] + v1 * matrix[1, index] + v2 * matrix[2, index] + v3 * matrix[3, index];
                        matrix[0, index] = matrix[0, index] - sum * tv0; matrix[1, index] = matrix[1, index] - sum * tv1;
                        matrix[2, index] = matrix[2, index] - sum * tv2; matrix[3, index] = matrix[3, index] - sum * tv3;
                        index++;
                    }
                }
                else if (rows == 5)
                {
                    v0 = vector[0]; tv0 = tau * v0; v1 = vector[1]; tv1 = tau * v1; v2 = vector[2]; tv2 = tau * v2; v3 = vector[3]; tv3 = tau * v3; v4 = vector[4]; tv4 = tau * v4; index = 0;
                    while (index < columns)
                    {
                        sum = v0 * matrix[0, index] + v1 * matrix[1, index] + v2 * matrix[2, index] + v3 * matrix[3, index] + v4 * matrix[4, index];
                        matrix[0, index] = matrix[0, index] - sum * tv0; matrix[1, index] = matrix[1, index] - sum * tv1;
                        matrix[2, index] = matrix[2, index] - sum * tv2; matrix[3, index] = matrix[3, index] - sum * tv3;
                        matrix[4, index] = matrix[4, index] - sum * tv4;
                        index++;
                    }
                }
                else if (rows == 6)
                {
                    v0 = vector[0]; tv0 = tau * v0; v1 = vector[1]; tv1 = tau * v1; v2 = vector[2]; tv2 = tau * v2; v3 = vector[3]; tv3 = tau * v3; v4 = vector[4]; tv4 = tau * v4; v5 = vector[5]; tv5 = tau * v5; index = 0;
                    while (index < columns)
                    {
                        sum = v0 * matrix[0, index] + v1 * matrix[1, index] + v2 * matrix[2, index] + v3 * matrix[3, index] + v4 * matrix[4, index] + v5 * matrix[5, index];
                        matrix[0, index] = matrix[0, index] - sum * tv0; matrix[1, index] = matrix[1, index] - sum * tv1;
                        matrix[2, index] = matrix[2, index] - sum * tv2; matrix[3, index] = matrix[3, index] - sum * tv3;
                        matrix[4, index] = matrix[4, index] - sum * tv4; matrix[5, index] = matrix[5, index] - sum * tv5;
                        index++;
                    }
                }
                else if (rows == 7)
                {
                    v0 = vector[0]; tv0 = tau * v0; v1 = vector[1]; tv1 = tau * v1; v2 = vector[2]; tv2 = tau * v2; v3 = vector[3]; tv3 = tau * v3; v4 = vector[4]; tv4 = tau * v4; v5 = vector[5]; tv5 = tau * v5; v6 = vector[6]; tv6 = tau * v6; index = 0;
                    while (index < columns)
                    {
                        sum = v0 * matrix[0, index] + v1 * matrix[1, index] + v2 * matrix[2, index] + v3 * matrix[3, index] + v4 * matrix[4, index] + v5 * matrix[5, index] + v6 * matrix[6, index];
                        matrix[0, index] = matrix[0, index] - sum * tv0; matrix[1, index] = matrix[1, index] - sum * tv1;
                        matrix[2, index] = matrix[2, index] - sum * tv2; matrix[3, index] = matrix[3, index] - sum * tv3;
                        matrix[4, index] = matrix[4, index] - sum * tv4; matrix[5, index] = matrix[5, index] - sum * tv5;
                        matrix[6, index] = matrix[6, index] - sum * tv6;
                        index++;
                    }
                }
                else if (rows == 8)
                {
                    v0 = vector[0]; tv0 = tau * v0; v1 = vector[1]; tv1 = tau * v1; v2 = vector[2]; tv2 = tau * v2; v3 = vector[3]; tv3 = tau * v3; v4 = vector[4]; tv4 = tau * v4; v5 = vector[5]; tv5 = tau * v5; v6 = vector[6]; tv6 = tau * v6; v7 = vector[7]; tv7 = tau * v7; index = 0;
                    while (index < columns)
                    {
                        sum = v0 * matrix[0, index] + v1 * matrix[1, index] + v2 * matrix[2, index] + v3 * matrix[3, index] + v4 * matrix[4, index] + v5 * matrix[5, index] + v6 * matrix[6, index] + v7 * matrix[7, index];
                        matrix[0, index] = matrix[0, index] - sum * tv0; matrix[1, index] = matrix[1, index] - sum * tv1;
                        matrix[2, index] = matrix[2, index] - sum * tv2; matrix[3, index] = matrix[3, index] - sum * tv3;
                        matrix[4, index] = matrix[4, index] - sum * tv4; matrix[5, index] = matrix[5, index] - sum * tv5;
                        matrix[6, index] = matrix[6, index] - sum * tv6; matrix[7, index] = matrix[7, index] - sum * tv7;
                        index++;
                    }
                }
                else if (rows == 9)
                {
                    v0 = vector[0]; tv0 = tau * v0; v1 = vector[1]; tv1 = tau * v1; v2 = vector[2]; tv2 = tau * v2; v3 = vector[3]; tv3 = tau * v3; v4 = vector[4]; tv4 = tau * v4; v5 = vector[5]; tv5 = tau * v5; v6 = vector[6]; tv6 = tau * v6; v7 = vector[7]; tv7 = tau * v7; v8 = vector[8]; tv8 = tau * v8; index = 0;
                    while (index < columns)
                    {
                        sum = v0 * matrix[0, index] + v1 * matrix[1, index] + v2 * matrix[2, index] + v3 * matrix[3, index] + v4 * matrix[4, index] + v5 * matrix[5, index] + v6 * matrix[6, index] + v7 * matrix[7, index] + v8 * matrix[8, index];
                        matrix[0, index] = matrix[0, index] - sum * tv0; matrix[1, index] = matrix[1, index] - sum * tv1;
                        matrix[2, index] = matrix[2, index] - sum * tv2; matrix[3, index] = matrix[3, index] - sum * tv3;
                        matrix[4, index] = matrix[4, index] - sum * tv4; matrix[5, index] = matrix[5, index] - sum * tv5;
                        matrix[6, index] = matrix[6, index] - sum * tv6; matrix[7, index] = matrix[7, index] - sum * tv7;
                        matrix[8, index] = matrix[8, index] - sum * tv8;
                        index++;
                    }
                }
                else if (rows == 10)
                {
                    // Ten is the largest unrolled order; any order above it, and also zero or a
                    // negative order, falls through to the general overload below.
                    v0 = vector[0]; tv0 = tau * v0; v1 = vector[1]; tv1 = tau * v1; v2 = vector[2]; tv2 = tau * v2; v3 = vector[3]; tv3 = tau * v3; v4 = vector[4]; tv4 = tau * v4; v5 = vector[5]; tv5 = tau * v5; v6 = vector[6]; tv6 = tau * v6; v7 = vector[7]; tv7 = tau * v7; v8 = vector[8]; tv8 = tau * v8; v9 = vector[9]; tv9 = tau * v9; index = 0;
                    while (index < columns)
                    {
                        sum = v0 * matrix[0, index] + v1 * matrix[1, index] + v2 * matrix[2, index] + v3 * matrix[3, index] + v4 * matrix[4, index] + v5 * matrix[5, index] + v6 * matrix[6, index] + v7 * matrix[7, index] + v8 * matrix[8, index] + v9 * matrix[9, index];
                        matrix[0, index] = matrix[0, index] - sum * tv0; matrix[1, index] = matrix[1, index] - sum * tv1;
                        matrix[2, index] = matrix[2, index] - sum * tv2; matrix[3, index] = matrix[3, index] - sum * tv3;
                        matrix[4, index] = matrix[4, index] - sum * tv4; matrix[5, index] = matrix[5, index] - sum * tv5;
                        matrix[6, index] = matrix[6, index] - sum * tv6; matrix[7, index] = matrix[7, index] - sum * tv7;
                        matrix[8, index] = matrix[8, index] - sum * tv8; matrix[9, index] = matrix[9, index] - sum * tv9;
                        index++;
                    }
                }
                else { DLARF(side, rows, columns, (ArraySlice<double>)vector, tau, matrix, work); }
            }
            else
            {
                // For the Right side the order is the number of columns; a single column is scaled
                // by 1 - tau * v0 * v0 in the same way as the single row on the Left side.
                if (columns == 1) { tv0 = 1 - tau * vector[0] * vector[0]; ArrayKernels.O(rows, tv0, matrix.Column(0)); }
                else if (columns == 2)
                {
                    // On the Right side the loop runs over the rows, and each row is updated as a
                    // whole, exactly as each column is on the Left side.
                    v0 = vector[0]; tv0 = tau * v0; v1 = vector[1]; tv1 = tau * v1; index = 0;
                    while (index < rows)
                    {
                        // This is the dot product of the current row with v. It must be taken from
                        // the unchanged row, before any of the writes below, because each new
                        // entry depends on every old entry in that row.
                        sum = v0 * matrix[index, 0] + v1 * matrix[index, 1];
                        // For example, v = (1, 0), tau = 2 and a row (4, 7) give sum = 4, so the
                        // row becomes (-4, 7): tau = 2 with a unit v reflects the first
                        // coordinate.
                        matrix[index, 0] = matrix[index, 0] - sum * tv0; matrix[index, 1] = matrix[index, 1] - sum * tv1;
                        index++;
                    }
                }
                else if (columns == 3)
                {
                    v0 = vector[0]; tv0 = tau * v0; v1 = vector[1]; tv1 = tau * v1; v2 = vector[2]; tv2 = tau * v2; index = 0;
                    while (index < rows)
                    {
                        sum = v0 * matrix[index, 0] + v1 * matrix[index, 1] + v2 * matrix[index, 2];
                        matrix[index, 0] = matrix[index, 0] - sum * tv0; matrix[index, 1] = matrix[index, 1] - sum * tv1;
                        matrix[index, 2] = matrix[index, 2] - sum * tv2;
                        index++;
                    }
                }
                else if (columns == 4)
                {
                    v0 = vector[0]; tv0 = tau * v0; v1 = vector[1]; tv1 = tau * v1; v2 = vector[2]; tv2 = tau * v2; v3 = vector[3]; tv3 = tau * v3; index = 0;
                    while (index < rows)
                    {
                        sum = v0 * matrix[index, 0] + v1 * matrix[index, 1] + v2 * matrix[index, 2] + v3 * matrix[index, 3];
                        matrix[index, 0] = matrix[index, 0] - sum * tv0; matrix[index, 1] = matrix[index, 1] - sum * tv1;
                        matrix[index, 2] = matrix[index, 2] - sum * tv2; matrix[index, 3] = matrix[index, 3] - sum * tv3;
                        index++;
                    }
                }
                else if (columns == 5)
                {
                    v0 = vector[0]; tv0 = tau * v0; v1 = vector[1]; tv1 = tau * v1; v2 = vector[2]; tv2 = tau * v2; v3 = vector[3]; tv3 = tau * v3; v4 = vector[4]; tv4 = tau * v4; index = 0;
                    while (index < rows)
                    {
                        sum = v0 * matrix[index, 0] + v1 * matrix[index, 1] + v2 * matrix[index, 2] + v3 * matrix[index, 3] + v4 * matrix[index, 4];
                        matrix[index, 0] = matrix[index, 0] - sum * tv0; matrix[index, 1] = matrix[index, 1] - sum * tv1;
                        matrix[index, 2] = matrix[index, 2] - sum * tv2; matrix[index, 3] = matrix[index, 3] - sum * tv3;
                        matrix[index, 4] = matrix[index, 4] - sum * tv4;
                        index++;
                    }
                }
                else if (columns == 6)
                {
                    v0 = vector[0]; tv0 = tau * v0; v1 = vector[1]; tv1 = tau * v1; v2 = vector[2]; tv2 = tau * v2; v3 = vector[3]; tv3 = tau * v3; v4 = vector[4]; tv4 = tau * v4; v5 = vector[5]; tv5 = tau * v5; index = 0;
                    while (index < rows)
                    {
                        sum = v0 * matrix[index, 0] + v1 * matrix[index, 1] + v2 * matrix[index, 2] + v3 * matrix[index, 3] + v4 * matrix[index, 4] + v5 * matrix[index, 5];
                        matrix[index, 0] = matrix[index, 0] - sum * tv0; matrix[index, 1] = matrix[index, 1] - sum * tv1;
                        matrix[index, 2] = matrix[index, 2] - sum * tv2; matrix[index, 3] = matrix[index, 3] - sum * tv3;
                        matrix[index, 4] = matrix[index, 4] - sum * tv4; matrix[index, 5] = matrix[index, 5] - sum * tv5;
                        index++;
                    }
                }
                else if (columns == 7)
                {
                    v0 = vector[0]; tv0 = tau * v0; v1 = vector[1]; tv1 = tau * v1; v2 = vector[2]; tv2 = tau * v2; v3 = vector[3]; tv3 = tau * v3; v4 = vector[4]; tv4 = tau * v4; v5 = vector[5]; tv5 = tau * v5; v6 = vector[6]; tv6 = tau * v6; index = 0;
                    while (index < rows)
                    {
                        sum = v0 * matrix[index, 0] + v1 * matrix[index, 1] + v2 * matrix[index, 2] + v3 * matrix[index, 3] + v4 * matrix[index, 4] + v5 * matrix[index, 5] + v6 * matrix[index, 6];
                        matrix[index, 0] = matrix[index, 0] - sum * tv0; matrix[index, 1] = matrix[index, 1] - sum * tv1;
                        matrix[index, 2] = matrix[index, 2] - sum * tv2; matrix[index, 3] = matrix[index, 3] - sum * tv3;
                        matrix[index, 4] = matrix[index, 4] - sum * tv4; matrix[index, 5] = matrix[index, 5] - sum * tv5;
                        matrix[index, 6] = matrix[index, 6] - sum * tv6;
                        index++;
                    }
                }
                else if (columns == 8)
                {
                    // Here the setup statement is split over two lines, but the computed values
                    // are the same as in the other orders.
                    v0 = vector[0]; tv0 = tau * v0; v1 = vector[1]; tv1 = tau * v1; v2 = vector[2]; tv2 = tau * v2; v3 = vector[3]; tv3 = tau * v3;
                    v4 = vector[4]; tv4 = tau * v4; v5 = vector[5]; tv5 = tau * v5; v6 = vector[6]; tv6 = tau * v6; v7 = vector[7]; tv7 = tau * v7; index = 0;
                    while (index < rows)
                    {
                        sum = v0 * matrix[index, 0] + v1 * matrix[index, 1] + v2 * matrix[index, 2] + v3 * matrix[index, 3] + v4 * matrix[index, 4] + v5 * matrix[index, 5] + v6 * matrix[index, 6] + v7 * matrix[index, 7];
                        matrix[index, 0] = matrix[index, 0] - sum * tv0; matrix[index, 1] = matrix[index, 1] - sum * tv1;
                        matrix[index, 2] = matrix[index, 2] - sum * tv2; matrix[index, 3] = matrix[index, 3] - sum * tv3;
                        matrix[index, 4] = matrix[index, 4] - sum * tv4; matrix[index, 5] = matrix[index, 5] - sum * tv5;
                        matrix[index, 6] = matrix[index, 6] - sum * tv6; matrix[index, 7] = matrix[index, 7] - sum * tv7;
                        index++;
                    }
                }
                else if (columns == 9)
                {
                    v0 = vector[0]; tv0 = tau * v0; v1 = vector[1]; tv1 = tau * v1; v2 = vector[2]; tv2 = tau * v2; v3 = vector[3]; tv3 = tau * v3; v4 = vector[4]; tv4 = tau * v4; v5 = vector[5]; tv5 = tau * v5; v6 = vector[6]; tv6 = tau * v6; v7 = vector[7]; tv7 = tau * v7; v8 = vector[8]; tv8 = tau * v8; index = 0;
                    while (index < rows)
                    {
                        sum = v0 * matrix[index, 0] + v1 * matrix[index, 1] + v2 * matrix[index, 2] + v3 * matrix[index, 3] + v4 * matrix[index, 4] + v5 * matrix[index, 5] + v6 * matrix[index, 6] + v7 * matrix[index, 7] + v8 * matrix[index, 8];
                        matrix[index, 0] = matrix[index, 0] - sum * tv0; matrix[index, 1] = matrix[index, 1] - sum * tv1;
                        matrix[index, 2] = matrix[index, 2] - sum * tv2; matrix[index, 3] = matrix[index, 3] - sum * tv3;
                        matrix[index, 4] = matrix[index, 4] - sum * tv4; matrix[index, 5] = matrix[index, 5] - sum * tv5;
                        matrix[index, 6] = matrix[index, 6] - sum * tv6; matrix[index, 7] = matrix[index, 7] - sum * tv7;
                        matrix[index, 8] = matrix[index, 8] - sum * tv8;
                        index++;
                    }
                }
                else if (columns == 10)
                {
                    v0 = vector[0]; tv0 = tau * v0; v1 = vector[1]; tv1 = tau * v1; v2 = vector[2]; tv2 = tau * v2; v3 = vector[3]; tv3 = tau * v3; v4 = vector[4]; tv4 = tau * v4; v5 = vector[5]; tv5 = tau * v5; v6 = vector[6]; tv6 = tau * v6; v7 = vector[7]; tv7 = tau * v7; v8 = vector[8]; tv8 = tau * v8; v9 = vector[9]; tv9 = tau * v9; index = 0;
                    while (index < rows)
                    {
                        sum = v0 * matrix[index, 0] + v1 * matrix[index, 1] + v2 * matrix[index, 2] + v3 * matrix[index, 3] + v4 * matrix[index, 4] + v5 * matrix[index, 5] + v6 * matrix[index, 6] + v7 * matrix[index, 7] + v8 * matrix[index, 8] + v9 * matrix[index, 9];
                        matrix[index, 0] = matrix[index, 0] - sum * tv0; matrix[index, 1] = matrix[index, 1] - sum * tv1;
                        matrix[index, 2] = matrix[index, 2] - sum * tv2; matrix[index, 3] = matrix[index, 3] - sum * tv3;
                        matrix[index, 4] = matrix[index, 4] - sum * tv4; matrix[index, 5] = matrix[index, 5] - sum * tv5;
                        matrix[index, 6] = matrix[index, 6] - sum * tv6; matrix[index, 7] = matrix[index, 7] - sum * tv7;
                        matrix[index, 8] = matrix[index, 8] - sum * tv8; matrix[index, 9] = matrix[index, 9] - sum * tv9;
                        index++;
                    }
                }
                else { DLARF(side, rows, columns, (ArraySlice<double>)vector, tau, matrix, work); }
            }
        }
    }
}
