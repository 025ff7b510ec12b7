namespace Extreme.Mathematics.LinearAlgebra
{
    partial class SparseCompressedColumnMatrix
    {
        /// <summary>
        /// Writes the stored entries of <paramref name="values"/> as column <paramref name="column"/>
        /// while filling (see <see cref="BeginFill"/>).
        /// </summary>
        internal void SetColumnEntries(int column, ISparseVector<double> values)
        {
            SparseArray<double> storage = values.GetStoredEntries();
            for (int k = storage.Beg; k < storage.End; k++)
                SetValueAtFilling(storage.Values[k], storage.Indexes[k], column);
        }

        /// <summary>
        /// The sparse LU decomposition.
        /// </summary>
        public override LUDecomposition GetLUDecomposition(bool overwriteMatrix)
        {
            return new SparseSingularLUDecomposition(this, overwriteMatrix);
        }

        /// <summary>
        /// A triangular matrix (such as a factor of the LU decomposition) solves by substitution;
        /// any other by its LU decomposition.
        /// </summary>
        public override DenseVector Solve(DenseVector rightHandSide, bool overwrite)
        {
            return TriangularSolve(rightHandSide, overwrite, false) ?? base.Solve(rightHandSide, overwrite);
        }

        public override DenseVector SolveTranspose(DenseVector rightHandSide, bool overwrite)
        {
            return TriangularSolve(rightHandSide, overwrite, true) ?? base.SolveTranspose(rightHandSide, overwrite);
        }

        // Substitution with a triangular matrix (a missing diagonal entry counts as 1); null when
        // the matrix is not triangular.
        DenseVector TriangularSolve(DenseVector rightHandSide, bool overwrite, bool transpose)
        {
            if (RowCount != ColumnCount)
                return null;
            int[] rows, columns;
            double[] values = GetNonzeroComponents(out rows, out columns);
            bool lower = true, upper = true;
            for (int k = 0; k < values.Length; k++)
            {
                if (rows[k] < columns[k]) lower = false;
                if (rows[k] > columns[k]) upper = false;
            }
            if (!lower && !upper)
                return null;
            int n = ColumnCount;
            int[] start = new int[n + 1];
            for (int k = 0; k < values.Length; k++)
                start[columns[k] + 1]++;
            for (int j = 0; j < n; j++)
                start[j + 1] += start[j];
            double[] diagonal = new double[n];
            for (int j = 0; j < n; j++)
                diagonal[j] = 1.0;
            for (int k = 0; k < values.Length; k++)
                if (rows[k] == columns[k])
                    diagonal[rows[k]] = values[k];

            DenseVector x = overwrite ? rightHandSide : rightHandSide.ToDenseVector();
            // Columns are taken first to last for a lower matrix and a transposed upper one.
            bool forward = lower ^ transpose;
            for (int step = 0; step < n; step++)
            {
                int j = forward ? step : n - 1 - step;
                if (transpose)
                {
                    double sum = x[j];
                    for (int k = start[j]; k < start[j + 1]; k++)
                        if (rows[k] != j)
                            sum -= values[k] * x[rows[k]];
                    x[j] = sum / diagonal[j];
                }
                else
                {
                    double xj = x[j] / diagonal[j];
                    x[j] = xj;
                    if (xj == 0.0)
                        continue;
                    for (int k = start[j]; k < start[j + 1]; k++)
                        if (rows[k] != j)
                            x[rows[k]] -= values[k] * xj;
                }
            }
            return x;
        }
    }
}
