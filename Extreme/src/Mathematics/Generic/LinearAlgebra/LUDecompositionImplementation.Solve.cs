/*
 * Solves square systems with the cached LU factors, for one vector or a matrix of right-hand
 * sides, with the matrix or its transpose. Each overload checks sizes, factors without write-back
 * and rejects a singular matrix. It then copies the right-hand side into a dense view of the
 * result, and the core routine overwrites that copy with the solution from the factored storage
 * and pivots. After each solve the factored storage is set back into luMatrix, so the matrix and
 * luStorage stay in step.
 */
using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    partial class LUDecompositionImplementation<A>
    {
        public override Vector<A> SolveInto(TransposeOperation operation, Vector<A> rightHandSide, Vector<A> result)
        {
            CheckSquare();
            LinearOperator<A>.CheckNotNull(rightHandSide, "rightHandSide");

            //
            // Check for dimension consistency
            //
            if (BaseMatrix.RowCount != rightHandSide.Length)
            {
                // The right-hand side length must equal the row count of the square matrix.
                throw new DimensionMismatchException(
                    DimensionType.Length, "rightHandSide", DimensionType.Row);
            }

            bool isReplaced = Factor(false);

            //
            // Check for singularity
            //
            if (IsSingular())
            {
                // Before throwing, factors computed on this call are set back into a row-major
                // luMatrix.
                if (isReplaced)
                {
                    if (luMatrix.ElementOrder == MatrixElementOrder.RowMajor)
                        luMatrix.SetRawStorage(this.luStorage);
                }
                throw new MatrixSingularException();
            }

            //
            // Assert validity of parameters
            //
            if (Object.ReferenceEquals(result, null))
                result = Vector<A>.Create(rightHandSide.Length);
            else if (result.Length != rightHandSide.Length)
                ThrowHelper.ThrowDimensionMismatch("rightHandSide", "result");

            //
            // Solve the system
            //
            DenseVector<A> denseResult = result.AsDenseVector();
            // The core routine replaces its right-hand side argument with the solution, so the
            // input is copied into the result first.
            rightHandSide.CopyTo(denseResult);

            int info = 0;
            // When the factors came from an earlier call, luStorage is refreshed from luMatrix
            // before use.
            if (!isReplaced)
                this.luStorage = luMatrix.GetRawStorage();
            var storage = denseResult.GetRawStorage();

            // The vector is viewed as an n-by-1 array so the matrix solver handles one right-hand
            // side; operation selects solving with the matrix or its transpose.
            CoreImplementations<A>.Decompositions.LUSolve(
                operation, RowCount, 1, this.luStorage, pivots.O, storage.AsArray2DFrom(0, result.Length), out info);
            luMatrix.SetRawStorage(this.luStorage);
            denseResult.SetRawStorage(storage);

            result = denseResult.CopyTo(result);
            // For the transposed system the solution takes the base matrix's row index, otherwise
            // its column index.
            result.Index = operation == TransposeOperation.Transpose ? BaseMatrix.RowIndex : BaseMatrix.ColumnIndex;
            return result;
        }

        public override Matrix<A> SolveInto(TransposeOperation operation, Matrix<A> rightHandSide, Matrix<A> result)
        {
            CheckSquare();
            LinearOperator<A>.CheckNotNull(rightHandSide, "rightHandSide");
            //
            // Check for dimension consistency
            //
            if (BaseMatrix.RowCount != rightHandSide.RowCount)
            {
                // The right-hand side must have one row per row of the square matrix.
                throw new DimensionMismatchException(DimensionType.Row, "rightHandSide", DimensionType.Row);
            }

            bool isReplaced = Factor(false);

            //
            // Check for singularity
            //
            if (IsSingular())
            {
                if (isReplaced)
                {
                    if (luMatrix.ElementOrder == MatrixElementOrder.RowMajor)
                        luMatrix.SetRawStorage(this.luStorage);
                }
                throw new MatrixSingularException();
            }

            //
            // Assert validity of parameters
            //
            if (Object.ReferenceEquals(result, null))
                result = Matrix<A>.Create(rightHandSide.RowCount, rightHandSide.ColumnCount);
            else
            {
                // A supplied result must have exactly the shape of the right-hand side, since the
                // input is copied into it before solving.
                if (result.RowCount != rightHandSide.RowCount)
                    throw new DimensionMismatchException(DimensionType.Row, "rightHandSide", DimensionType.Row, "result");
                if (result.ColumnCount != rightHandSide.ColumnCount)
                    throw new DimensionMismatchException(DimensionType.Column, "rightHandSide", DimensionType.Column, "result");
            }

            //
            // Solve the system
            //
            DenseMatrix<A> denseResult = result.AsDenseMatrix();
            rightHandSide.CopyTo(denseResult);

            int info = 0;
            if (!isReplaced)
                this.luStorage = luMatrix.GetRawStorage();
            var storage = denseResult.GetRawStorage();

            // The number of right-hand sides is the result's column count, which the checks above
            // make equal to the input's.
            CoreImplementations<A>.Decompositions.LUSolve(
                operation, RowCount, result.ColumnCount, this.luStorage, pivots.O, storage, out info);

            luMatrix.SetRawStorage(this.luStorage);
            denseResult.SetRawStorage(storage);
            return denseResult.CopyTo(result);
        }
    }
}
