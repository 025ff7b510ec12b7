/*
 * Solves linear systems with the Cholesky factors, for a single vector or for a matrix of
 * right-hand sides. Both overloads check sizes, run the factorization and reject a singular
 * matrix. Each then copies the right-hand side into a dense view of the result, and the core
 * routine overwrites that copy with the solution using the stored factor. The solved storage is
 * set back into the dense view and copied into the result that is returned.
 */
using System;
using Extreme.Mathematics.Generic;
using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    partial class CholeskyDecompositionImplementation<A>
    {
        public override Vector<A> SolveInto(TransposeOperation operation,
            Vector<A> rightHandSide, Vector<A> result)
        {
            LinearOperator<A>.CheckNotNull(rightHandSide, "rightHandSide");

            // Check for dimension consistency
            if (BaseMatrix.ColumnCount != rightHandSide.Length)
            {
                // The right-hand side length must equal the matrix dimension.
                throw new DimensionMismatchException(
                    DimensionType.Length, "rightHandSide", DimensionType.Column);
            }

            //
            // Do the decomposition if necessary and signal an environment exception,
            // if the matrix is singular.
            //
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();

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
            var denseResult = result.AsDenseVector();
            // The core routine replaces its right-hand side argument with the solution, so the
            // input is copied into the result first.
            rightHandSide.CopyTo(denseResult);
            var upperFactor = UpperTriangularFactor as TriangularMatrix<A>;
            MatrixTriangle triangleMode = upperFactor.TriangleMode;
            // Row-major storage is read by the core routine as its transpose, so the triangle flag
            // is swapped: a row-major upper triangle is passed as lower, and lower as upper.
            if (upperFactor.ElementOrder == MatrixElementOrder.RowMajor)
                triangleMode = triangleMode != MatrixTriangle.Upper ? MatrixTriangle.Upper : MatrixTriangle.Lower;

            int info;
            var storage = denseResult.GetRawStorage();
            // The dense vector is viewed as an n-by-1 two-dimensional array, so the routine that
            // handles many right-hand sides also solves a single one.
            CoreImplementations<A>.Decompositions.CholeskySolve(
                triangleMode, upperFactor.RowCount, 1,
                upperFactor.Storage,
                storage.AsArray2DFrom(0, denseResult.Length),
                out info);
            // The solved storage goes back into the dense view before it is copied into result.
            denseResult.SetRawStorage(storage);
            return denseResult.CopyTo(result);
        }

        public override Matrix<A> SolveInto(TransposeOperation operation,
            Matrix<A> rightHandSide, Matrix<A> result)
        {
            LinearOperator<A>.CheckNotNull(rightHandSide, "rightHandSide");

            // Check for dimension consistency
            if (BaseMatrix.ColumnCount != rightHandSide.RowCount)
            {
                // The right-hand side must have one row per column of the matrix.
                throw new DimensionMismatchException(
                    DimensionType.Row, "rightHandSide", DimensionType.Column);
            }

            //
            // Do the decomposition if necessary and signal an environment exception,
            // if the matrix is singular.
            //
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();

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
            var denseResult = result.AsDenseMatrix();
            // The right-hand side is copied in first because the core routine overwrites it with
            // the solution.
            rightHandSide.CopyTo(denseResult);
            var upperFactor = UpperTriangularFactor as TriangularMatrix<A>;
            MatrixTriangle triangleMode = upperFactor.TriangleMode;
            // Same triangle swap as for vectors: row-major storage is seen by the core routine as
            // transposed.
            if (upperFactor.ElementOrder == MatrixElementOrder.RowMajor)
                triangleMode = triangleMode != MatrixTriangle.Upper ? MatrixTriangle.Upper : MatrixTriangle.Lower;

            int info;
            var storage = denseResult.GetRawStorage();
            // The number of right-hand sides is the result's column count, which the checks above
            // make equal to the input's.
            CoreImplementations<A>.Decompositions.CholeskySolve(triangleMode, upperFactor.RowCount,
                result.ColumnCount, upperFactor.Storage, storage, out info);
            denseResult.SetRawStorage(storage);
            return denseResult.CopyTo(result);
        }
    }
}
