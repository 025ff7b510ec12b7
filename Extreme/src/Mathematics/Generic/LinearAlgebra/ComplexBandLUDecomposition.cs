/*
 * Computes an LU factorization with row pivoting of a complex band matrix and uses it to solve
 * systems, invert, and estimate rank and conditioning. Decompose runs once, picks the factor
 * storage (the matrix's own band when Overwrite is set, otherwise a general band copy), and calls
 * the core band LU routine. It then wraps that one shared storage as a banded upper factor and a
 * unit lower factor. Every other public method calls Decompose first and then passes the same
 * factorStorage, pivots and bandwidth fields to a core routine, so those fields are only
 * meaningful after decomposition.
 */
using System;
using System.Collections.Generic;
using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    sealed class ComplexBandLUDecomposition<A> : LUDecomposition<Complex<A>>
    {
        /// <summary>
        /// Copied from the matrix in Decompose; every core call receives both values so that all of
        /// them read factorStorage with the same layout.
        /// </summary>
        int lowerBandwidth, upperBandwidth;
        /// <summary>
        /// Band storage shared by both factors: the diagonal of U sits in row lowerBandwidth +
        /// upperBandwidth, which Rank reads, and the lower factor's view starts at that same row.
        /// </summary>
        Array2D<Complex<A>> factorStorage;
        /// <summary>
        /// Row interchanges recorded by the core routine; pivots.O goes to every solve so that
        /// right-hand sides receive the same interchanges.
        /// </summary>
        PivotVector pivots;
        /// <summary>
        /// oneNorm is taken from the unfactored matrix and is used by Rank and the condition
        /// estimate.
        /// </summary>
        A oneNorm, singularityThreshold;

        public ComplexBandLUDecomposition(BandMatrix<Complex<A>> bandMatrix, bool overwrite)
            : base(bandMatrix, overwrite)
        {
            singularityThreshold = Operations<A>.Epsilon;

            if (object.ReferenceEquals(bandMatrix, null))
                throw new System.ArgumentNullException("bandMatrix{T}");

            // Scales epsilon by the smaller dimension, so a 5×8 matrix gives 5·epsilon.
            singularityThreshold = Operations<A>.Multiply(Operations<A>.Epsilon,
                Operations<A>.FromInt32(Math.Min(bandMatrix.RowCount, bandMatrix.ColumnCount)));
        }

        public override void Decompose()
        {
            // Later calls return at once, so every method can call Decompose before reading the
            // factors without factoring again.
            if (Done)
                return;

            BandMatrix<Complex<A>> bandMatrix = BaseMatrix as BandMatrix<Complex<A>>;
            this.lowerBandwidth = bandMatrix.LowerBandwidth;
            this.upperBandwidth = bandMatrix.UpperBandwidth;

            // A null Values array means no storage has been set up yet, so storage is chosen only
            // on the first decomposition.
            if(factorStorage.Values == null)
            {
                if (Overwrite)
                {
                    // The view begins lowerBandwidth rows before the stored band, giving the rows
                    // that U's widened bandwidth of lowerBandwidth + upperBandwidth needs.
                    factorStorage = ((BandMatrix<Complex<A>>)BaseMatrix).Storage.From(-lowerBandwidth, 0);
                }
                else
                    factorStorage = bandMatrix.ToGeneralBandMatrix(true).
                        Storage.From(-lowerBandwidth, 0);
            }

            // Read before the core routine runs, because in Overwrite mode that routine replaces
            // the matrix's own storage.
            oneNorm = bandMatrix.OneNorm().Re;
            // One pivot slot for each of the min(rows, columns) elimination steps.
            pivots = new PivotVector(bandMatrix.RowCount, 
                new int[Math.Min(bandMatrix.RowCount, bandMatrix.ColumnCount)]);

            int n;
            CoreImplementations<A>.Decompositions.BandLUDecompose(bandMatrix.RowCount, bandMatrix.ColumnCount, lowerBandwidth, upperBandwidth,
                factorStorage, pivots.O, out n);

            // A positive n marks the matrix singular. The factors are still built, but the solve
            // and inverse methods then throw.
            if (n > 0)
                SetSingular();

            RowPermutation = pivots.ToPermutation();
            // Only rows are interchanged, so the column permutation is the identity.
            ColumnPermutation = new Permutation(bandMatrix.ColumnCount);

            // U has min(rows, columns) rows and bandwidth lowerBandwidth + upperBandwidth to hold
            // the fill-in that row interchanges create.
            UpperTriangularFactor = new BandMatrix<Complex<A>>(MatrixTriangle.Upper,
                Math.Min(bandMatrix.RowCount, bandMatrix.ColumnCount),
                bandMatrix.ColumnCount, lowerBandwidth + upperBandwidth, MatrixDiagonal.NonUnitDiagonal, factorStorage);
            // L has a unit diagonal, so only its lowerBandwidth subdiagonals are read, from rows
            // after U's diagonal row.
            LowerTriangularFactor = new BandMatrix<Complex<A>>(
                MatrixTriangle.Lower, bandMatrix.RowCount,
                Math.Min(bandMatrix.RowCount, bandMatrix.ColumnCount),
                lowerBandwidth, MatrixDiagonal.UnitDiagonal, factorStorage.From(lowerBandwidth + upperBandwidth, 0));

            Done = true;
        }

        public override Vector<Complex<A>> SolveInto(TransposeOperation operation, 
            Vector<Complex<A>> rightHandSide, Vector<Complex<A>> result)
        {
            this.CheckSquare();
            LinearOperator<Complex<A>>.CheckNotNull(rightHandSide, "rightHandSide");

            if (BaseMatrix.RowCount != rightHandSide.Length)
                throw new DimensionMismatchException(DimensionType.Length,
                    "rightHandSide", DimensionType.Row);

            Decompose();

            if (IsSingular())
                throw new MatrixSingularException();

            if (object.ReferenceEquals(result, null))
                result = Vector<Complex<A>>.Create(rightHandSide.Length);
            else
            {
                if (result.Length != rightHandSide.Length)
                    ThrowHelper.ThrowDimensionMismatch("rightHandSide", "result");
            }

            // The right-hand side is copied into dense storage, and the core solve overwrites it
            // with the solution; the final CopyTo moves the result into the caller's vector.
            DenseVector<Complex<A>> resultVector = result.AsDenseVector();
            rightHandSide.CopyTo(resultVector);

            int n;

            // The vector is viewed as a one-column array so that the multi-column band solve can
            // be reused with one right-hand side.
            Array1D<Complex<A>> storage = resultVector.GetRawStorage();
            CoreImplementations<A>.Decompositions.BandLUSolve(operation, RowCount, lowerBandwidth, upperBandwidth, 1,
                factorStorage, pivots.O, storage.AsArray2DFrom(0, result.Length), out n);

            resultVector.SetRawStorage(storage);

            return resultVector.CopyTo(result);
        }

        public override Matrix<Complex<A>> SolveInto(TransposeOperation operation,
            Matrix<Complex<A>> rightHandSide, Matrix<Complex<A>> result)
        {
            this.CheckSquare();
            LinearOperator<Complex<A>>.CheckNotNull(rightHandSide, "rightHandSide");

            if (BaseMatrix.RowCount != rightHandSide.RowCount)
                throw new DimensionMismatchException(DimensionType.Row, "rightHandSide", DimensionType.Row);

            Decompose();

            if (IsSingular())
                throw new MatrixSingularException();

            if (object.ReferenceEquals(result, null))
                result = Matrix<Complex<A>>.Create(
                    rightHandSide.RowCount, rightHandSide.ColumnCount);
            else
                rightHandSide.CheckSameDimensions("rightHandSide", result, "result");

            DenseMatrix<Complex<A>> resultMatrix = result.AsDenseMatrix();
            int n;

            Array2D<Complex<A>> storage = resultMatrix.GetRawStorage();
            // Solves for all result.ColumnCount columns in one core call, working in the dense
            // storage of resultMatrix.
            CoreImplementations<A>.Decompositions.BandLUSolve(operation, RowCount, lowerBandwidth, upperBandwidth, result.ColumnCount,
                factorStorage, pivots.O, storage, out n);

            resultMatrix.SetRawStorage(storage);

            return resultMatrix.CopyTo(result);
        }

        public override int Rank(Complex<A> tolerance)
        {
            Decompose();

            A tol = tolerance.Re;
            // Only the real part of tolerance is used; SetZeroTolerance may replace it with a
            // value based on oneNorm.
            Decomposition<Complex<A>>.SetZeroTolerance(ref tol, BaseMatrix, oneNorm);
            
            ArraySlice<Complex<A>> diagonal = factorStorage.Row(lowerBandwidth + upperBandwidth);

            int count = 0;
            int n = Math.Min(RowCount, ColumnCount);
            // Counts diagonal entries of U whose magnitude is at least tol, so magnitudes 3, 1e-20
            // and 2 with tol 1e-10 give rank 2.
            for (int i = 0; i < n; i++)
            {
                if (Operations<A>.GreaterThanOrEqual(diagonal[i].Magnitude, tol))
                    count++;
            }

            return count;
        }

        public override Matrix<Complex<A>> GetInverse(bool overwriteBaseMatrix)
        {
            if (BaseMatrix.RowCount != BaseMatrix.ColumnCount)
                throw new DimensionMismatchException(StringResources.GetString("matrixNotSquare"));

            Decompose();

            if (IsSingular())
                throw new MatrixSingularException();

            DenseMatrix<Complex<A>> result = DenseMatrix<Complex<A>>.GetIdentity(
                BaseMatrix.ColumnCount);

            int n;
            CoreImplementations<A>.Decompositions.BandLUSolve(TransposeOperation.None, BaseMatrix.RowCount,
                lowerBandwidth, upperBandwidth, result.ColumnCount, factorStorage, pivots.O, result.Storage, out n);

            return result;
        }

        public override Complex<A> EstimateConditionNumber()
        {
            Decompose();

            int n;
            A r;
            CoreImplementations<A>.Decompositions.BandLUEstimateCondition(MatrixNorm.OneNorm, RowCount, lowerBandwidth, upperBandwidth,
                factorStorage, pivots.O, oneNorm, out r, out n);

            // The core routine returns a reciprocal condition estimate r in the one-norm, so r =
            // 0.01 is returned as 100.
            return Operations<A>.Reciprocal(r);
        }
    }
}
