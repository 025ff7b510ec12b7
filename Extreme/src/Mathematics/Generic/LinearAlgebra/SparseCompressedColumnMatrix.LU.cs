using System;
using System.Collections.Generic;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    public sealed partial class SparseCompressedColumnMatrix<T>
    {
        /// <summary>
        /// The LU decomposition P A Q = L U of this square matrix, column by column (left-looking):
        /// step k takes the column that <paramref name="columnPermutation"/> moves to position k.
        /// The pivot is the largest element of the column among the rows not yet used, except that
        /// the diagonal element is kept when it is at least <paramref name="threshold"/> times that
        /// largest one. L has a unit diagonal that is not stored; the diagonal of U is the last
        /// element of each of its columns. The row permutation moves row i to position
        /// <paramref name="rowPermutation"/>[i]. Returns 0, or -1 - k when the pivot of step k is zero.
        /// </summary>
        internal int YF(T threshold, Permutation columnPermutation,
            out SparseCompressedColumnMatrix<T> lower, out SparseCompressedColumnMatrix<T> upper, out Permutation rowPermutation)
        {
            int n = ColumnCount;
            if (RowCount != n)
                throw new MatrixNotSquareException();
            Permutation columnOrder = columnPermutation.GetInverse();
            var positionOfRow = new int[n];
            for (int i = 0; i < n; i++)
                positionOfRow[i] = -1;
            var rowOfPosition = new int[n];
            var lowerRows = new List<int>[n];
            var lowerValues = new List<T>[n];
            var upperRows = new List<int>[n];
            var upperValues = new List<T>[n];
            var x = new T[n];
            int info = 0;

            for (int k = 0; k < n; k++)
            {
                for (int i = 0; i < n; i++)
                    x[i] = Operations<T>.Zero;
                int column = columnOrder[k];
                for (int p = pointerB[column]; p < pointerE[column]; p++)
                    x[rows[p]] = values[p];

                upperRows[k] = new List<int>();
                upperValues[k] = new List<T>();
                for (int j = 0; j < k; j++)
                {
                    T xj = x[rowOfPosition[j]];
                    if (Operations<T>.IsZero(xj))
                        continue;
                    upperRows[k].Add(j);
                    upperValues[k].Add(xj);
                    for (int q = 0; q < lowerRows[j].Count; q++)
                    {
                        int i = lowerRows[j][q];
                        x[i] = Operations<T>.Subtract(x[i], Operations<T>.Multiply(lowerValues[j][q], xj));
                    }
                }

                int pivotRow = -1;
                T largest = Operations<T>.Zero;
                for (int i = 0; i < n; i++)
                {
                    if (positionOfRow[i] >= 0)
                        continue;
                    T magnitude = Operations<T>.Abs(x[i]);
                    if (pivotRow < 0 || Operations<T>.GreaterThan(magnitude, largest))
                    {
                        pivotRow = i;
                        largest = magnitude;
                    }
                }
                if (positionOfRow[column] < 0 && !Operations<T>.IsZero(x[column])
                    && !Operations<T>.LessThan(Operations<T>.Abs(x[column]), Operations<T>.Multiply(threshold, largest)))
                    pivotRow = column;
                T pivot = x[pivotRow];
                if (Operations<T>.IsZero(pivot) && info == 0)
                    info = -1 - k;
                positionOfRow[pivotRow] = k;
                rowOfPosition[k] = pivotRow;
                upperRows[k].Add(k);
                upperValues[k].Add(pivot);

                lowerRows[k] = new List<int>();
                lowerValues[k] = new List<T>();
                if (!Operations<T>.IsZero(pivot))
                    for (int i = 0; i < n; i++)
                        if (positionOfRow[i] < 0 && !Operations<T>.IsZero(x[i]))
                        {
                            lowerRows[k].Add(i);
                            lowerValues[k].Add(Operations<T>.Divide(x[i], pivot));
                        }
            }

            // L's rows are renumbered by their pivot position, in increasing order.
            var lowerCounts = new int[n];
            var upperCounts = new int[n];
            for (int k = 0; k < n; k++)
            {
                lowerCounts[k] = lowerRows[k].Count;
                upperCounts[k] = upperRows[k].Count;
            }
            lower = new SparseCompressedColumnMatrix<T>(n, n, MatrixStructure.LowerTriangular, MatrixTriangle.Lower, MatrixDiagonal.UnitDiagonal, lowerCounts);
            upper = new SparseCompressedColumnMatrix<T>(n, n, MatrixStructure.UpperTriangular, MatrixTriangle.Upper, MatrixDiagonal.NonUnitDiagonal, upperCounts);
            for (int k = 0; k < n; k++)
            {
                var entries = new KeyValuePair<int, T>[lowerCounts[k]];
                for (int q = 0; q < entries.Length; q++)
                    entries[q] = new KeyValuePair<int, T>(positionOfRow[lowerRows[k][q]], lowerValues[k][q]);
                Array.Sort(entries, (a, b) => a.Key.CompareTo(b.Key));
                for (int q = 0; q < entries.Length; q++)
                {
                    lower.rows[lower.pointerB[k] + q] = entries[q].Key;
                    lower.values[lower.pointerB[k] + q] = entries[q].Value;
                }
                for (int q = 0; q < upperCounts[k]; q++)
                {
                    upper.rows[upper.pointerB[k] + q] = upperRows[k][q];
                    upper.values[upper.pointerB[k] + q] = upperValues[k][q];
                }
            }
            rowPermutation = new Permutation(positionOfRow);
            return info;
        }
    }
}
