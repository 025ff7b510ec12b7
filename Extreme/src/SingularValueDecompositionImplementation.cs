/*
 * Computes the singular value decomposition of a dense matrix. It works on the input itself when
 * overwriting is allowed and the input is dense, and on a dense copy otherwise. The requested
 * factors decide whether singular-vector matrices are allocated and which job code the core
 * routine receives. The results are written directly into those matrices and into the singular
 * value array.
 */
using System;
using System.Linq;
using Extreme.Collections;
using Extreme.Statistics;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Generic.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme
{
    internal class SingularValueDecompositionImplementation<A> : SingularValueDecomposition<A>
    {
        public SingularValueDecompositionImplementation(DenseMatrix<A> matrix, SingularValueDecompositionFactors factors, bool overwrite)
            : base(matrix, factors, overwrite)
        { }

        public override void Decompose()
        {
            if (Done) return;
            DenseMatrix<A> dense = null;
            // Overwriting reuses the input's storage only for dense input; any other input is
            // copied.
            if (Overwrite) dense = BaseMatrix as DenseMatrix<A>;
            if (dense == null) dense = BaseMatrix.ToDenseMatrix();
            int rows = dense.RowCount;
            int columns = dense.ColumnCount;
            int count = Math.Min(rows, columns);
            Array2D<A> leftStorage;
            Array2D<A> rightStorage;
            A[] values;
            leftStorage = Array2D<A>.Empty;
            rightStorage = Array2D<A>.Empty;
            values = new A[count];
            // Either vector flag allocates the left matrix: rows×count for Thin and rows×rows
            // otherwise, so a 5×3 input gives 5×3 thin or 5×5 full.
            if ((RequestedFactors & SingularValueDecompositionFactors.LeftSingularVectors)
                == SingularValueDecompositionFactors.LeftSingularVectors ||
                (RequestedFactors & SingularValueDecompositionFactors.RightSingularVectors)
                == SingularValueDecompositionFactors.RightSingularVectors)
            {
                var left = Matrix<A>.Create(rows, RequestedFactors
                    == SingularValueDecompositionFactors.Thin ? count : rows);
                leftStorage = left.Storage;
                LeftSingularVectors = left;
            }

            // Under the same condition the right matrix is allocated row-major, columns×count for
            // Thin and columns×columns otherwise.
            if ((RequestedFactors & SingularValueDecompositionFactors.LeftSingularVectors)
                == SingularValueDecompositionFactors.LeftSingularVectors ||
                (RequestedFactors & SingularValueDecompositionFactors.RightSingularVectors)
                == SingularValueDecompositionFactors.RightSingularVectors)
            {
                var right = new DenseMatrix<A>(columns,
                    RequestedFactors == SingularValueDecompositionFactors.Thin ?
                        count : columns, MatrixElementOrder.RowMajor);
                rightStorage = right.Storage;
                RightSingularVectors = right;
            }
            // Job 'S' asks for thin vectors, 'A' for full ones and 'N' for values only; only
            // RequestedFactors equal to Thin selects 'S'.
            char job = ((RequestedFactors & SingularValueDecompositionFactors.LeftSingularVectors) == SingularValueDecompositionFactors.LeftSingularVectors ||
                (RequestedFactors & SingularValueDecompositionFactors.RightSingularVectors) == SingularValueDecompositionFactors.RightSingularVectors)
                ? (RequestedFactors == SingularValueDecompositionFactors.Thin ? 'S' : 'A') : 'N';
            int info;
            CoreImplementations<A>.Decompositions.SingularValueDecompose(job, rows, columns, dense.Storage, values, leftStorage,
                rightStorage, out info);
            SingularValues = Vector<A>.Create(count, values, true);
            // Only the last singular value is tested, and only for exact zero.
            if (Operations<A>.IsZero(values[values.Length - 1])) SetSingular();
            Done = true;
        }
    }
}
