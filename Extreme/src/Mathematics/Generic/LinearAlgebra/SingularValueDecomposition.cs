/*
 * Base class for singular value decompositions of dense matrices. A subclass's Decompose fills the
 * singular values and the left and right singular vectors through protected setters.
 * RequestedFactors records which vector sets to compute; the vector getters and the solving
 * methods widen it before the decomposition runs, and it cannot be set once Done is true.
 * Condition number, rank, inverse, pseudo-inverse and solves are built from the stored factors,
 * with index 0 treated as the largest singular value.
 */
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra;
using System;
using System.Collections.ObjectModel;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
	public abstract class SingularValueDecomposition<T> : Decomposition<T>
	{
		public SingularValueDecomposition(DenseMatrix<T> matrix, bool overwrite)
			: this(matrix, SingularValueDecompositionFactors.All, overwrite)
		{
		}

		public SingularValueDecomposition(DenseMatrix<T> matrix, SingularValueDecompositionFactors requestedFactors, bool overwrite)
			: base(matrix, overwrite)
		{
			this.requestedFactors = SingularValueDecompositionFactors.All;
			this.requestedFactors = requestedFactors;
		}

		SingularValueDecompositionFactors requestedFactors;

		public SingularValueDecompositionFactors RequestedFactors
		{
			get
			{
				return requestedFactors;
			}
			set
			{
				if (Done)
					throw new System.InvalidOperationException();
				requestedFactors = value;
			}
		}

		Vector<T> singularValues;

		public Vector<T> SingularValues
		{
			get
			{
				Decompose();
				return singularValues;
			}
			protected set
			{
				singularValues = value;
				svm = null; // invalidate singular value matrix
			}
		}

		DiagonalMatrix<T> svm;

		public DiagonalMatrix<T> SingularValueMatrix
		{
			get
			{
				Decompose();
				if (object.ReferenceEquals(svm, null))
					svm = new DiagonalMatrix<T>(BaseMatrix.RowCount, BaseMatrix.ColumnCount, singularValues);
				return svm;
			}
		}

		Matrix<T> left;

		public Matrix<T> LeftSingularVectors
		{
			get
			{
				// Before decomposing, reading the vectors adds them to the request. Once done, the
				// stored value is returned as is, and it stays null if no subclass set it.
				if (!Done)
				{
					requestedFactors |= SingularValueDecompositionFactors.LeftSingularVectors;
					Decompose();
				}
				return left;
			}
			protected set
			{
				left = value;
			}
		}

		Matrix<T> right;

		public Matrix<T> RightSingularVectors
		{
			get
			{
				if (!Done)
				{
					requestedFactors |= SingularValueDecompositionFactors.RightSingularVectors;
					Decompose();
				}
				return right;
			}
			protected set
			{
				right = value;
			}
		}

		public override T EstimateConditionNumber()
		{
			Decompose();
			// Ratio of the first singular value to the last; for example, values 4, 2 and 0.5 give
			// 8.
			return Operations<T>.Divide(
				singularValues[0], singularValues[singularValues.Length - 1]);
		}

		public override T GetDeterminant()
		{
			Decompose();
			T result = singularValues[0];
			for (int i = 1; i < singularValues.Length; ++i)
				result = Operations<T>.Multiply(result, singularValues.GetValue(i));
			return result;
		}

		public override Matrix<T> GetInverse(bool overwrite)
		{
			Decompose();
			requestedFactors = SingularValueDecompositionFactors.Thin;
			Decompose();
			if (IsSingular())
				throw new MatrixSingularException();
			DenseMatrix<T> result = Matrix<T>.Create(BaseMatrix.ColumnCount, BaseMatrix.RowCount);
			// Builds the inverse as a sum of terms, each being 1/σi times column i of the right
			// vectors times the conjugate of column i of the left vectors. The result is n×m.
			for (int i = result.RowCount - 1; i >= 0; --i)
			{
				result.AddConjugateOuterProduct(
					Operations<T>.Reciprocal(singularValues[i]),
					right.GetColumn(i), left.GetColumn(i));
			}
			return result;
		}

		public override int Rank(T tolerance)
		{
			Decompose();

			// A negative tolerance selects the default eps·max(m,n)·σ0. For a 3×5 matrix with σ0 =
			// 10, that is 50·eps.
			if (Operations<T>.Sign(tolerance) < 0)
				tolerance = Operations<T>.Multiply(
					Operations<T>.Multiply(
					Operations<T>.Epsilon,
					Operations<T>.FromInt32(Math.Max(BaseMatrix.RowCount, BaseMatrix.ColumnCount))),
					singularValues.GetValue(0));
			int result = 0;
			// Counts singular values from the front and stops at the first one below the
			// tolerance, which relies on descending order.
			while (result < singularValues.Length && Operations<T>.GreaterThanOrEqual(singularValues.GetValue(result), tolerance))
				result++;
			return result;
		}

		public override Matrix<T> SolveInto(TransposeOperation operation, Matrix<T> rightHandSide, Matrix<T> result)
		{
			Decompose();
			LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");
			if (BaseMatrix.RowCount != rightHandSide.RowCount)
				throw new ArgumentException(StringResources.GetString("operationDimensionMismatch"), "rightHandSide");
			// Solving needs both vector sets, so the request is widened before Decompose runs.
			requestedFactors = SingularValueDecompositionFactors.All;
			Decompose();
			if (IsSingular())
				throw new MatrixSingularException();
			// With A = U Σ V^H, the untransposed case applies the left vectors
			// conjugate-transposed, divides the rows by the singular values, and then applies the
			// right vectors. All three steps use the one result buffer.
			if ((operation & TransposeOperation.Transpose) == 0)
			{
				result = LinearOperator<T>.MultiplyInto(left,
					operation ^ TransposeOperation.ConjugateTranspose, rightHandSide, result);
				result.UnscaleRowsInPlace(singularValues);
				return LinearOperator<T>.MultiplyInto(right, operation, result, result);
			}
			else
			{
				// The transpose bit is cleared, and the two vector sets swap roles: the first
				// product uses the right vectors and the last uses the left.
				operation ^= TransposeOperation.Transpose;
				result = LinearOperator<T>.MultiplyInto(right,
					operation ^ TransposeOperation.ConjugateTranspose, rightHandSide, result);
				result.UnscaleRowsInPlace(singularValues);
				return LinearOperator<T>.MultiplyInto(left, operation, result, result);
			}
		}

		public override Vector<T> SolveInto(TransposeOperation operation, Vector<T> rightHandSide, Vector<T> result)
		{
			Decompose();
			LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");
			if (BaseMatrix.RowCount != rightHandSide.Length)
				throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Row);
			requestedFactors = SingularValueDecompositionFactors.All;
			Decompose();
			if (IsSingular())
				throw new MatrixSingularException();
			if ((operation & TransposeOperation.Transpose) == 0)
			{
				result = LinearOperator<T>.MultiplyInto(left,
					operation ^ TransposeOperation.ConjugateTranspose, rightHandSide, result);
				result.ElementwiseDivideInPlace(singularValues);
				return LinearOperator<T>.MultiplyInto(right, operation, result, result);
			}
			else
			{
				operation ^= TransposeOperation.Transpose;
				result = LinearOperator<T>.MultiplyInto(right,
					operation ^ TransposeOperation.ConjugateTranspose, rightHandSide, result);
				result.ElementwiseDivideInPlace(singularValues);
				return LinearOperator<T>.MultiplyInto(left, operation, result, result);
			}
		}

		public DenseMatrix<T> GetPseudoInverse()
		{
			return GetPseudoInverse(Operations<T>.Epsilon);
		}

		public DenseMatrix<T> GetPseudoInverse(T tolerance)
		{
			requestedFactors = SingularValueDecompositionFactors.All;
			Decompose();
			DenseMatrix<T> result = Matrix<T>.Create(BaseMatrix.ColumnCount, BaseMatrix.RowCount);
			// A value below the tolerance ends the loop, so it and every later value add no term.
			// The parameterless overload passes the type's epsilon.
			for (int i = 0; i < singularValues.Length && Operations<T>.GreaterThanOrEqual(singularValues[i], tolerance); ++i)
			{
				result.AddConjugateOuterProduct(
					Operations<T>.Reciprocal(singularValues[i]),
					right.GetColumn(i), left.GetColumn(i));
			}
			return result;
		}

		ReadOnlyCollection<Matrix<T>> factors;

		public override ReadOnlyCollection<Matrix<T>> Factors
		{
			get
			{
				// Factors needs both vector sets. If fewer were requested and the decomposition
				// has already run, this throws rather than recomputing.
				if ((requestedFactors & SingularValueDecompositionFactors.All) != SingularValueDecompositionFactors.All)
				{
					if (Done)
						throw new System.InvalidOperationException();
					requestedFactors = SingularValueDecompositionFactors.All;
				}
				Decompose();
				// Caches three factors: the left vectors, the m×n singular value matrix and the
				// conjugate transpose of the right vectors. Their product in that order is the
				// base matrix.
				if (object.ReferenceEquals(factors, null))
					factors = new ReadOnlyCollection<Matrix<T>>(
						new Matrix<T>[]
					{
						LeftSingularVectors,
						SingularValueMatrix,
						RightSingularVectors.ConjugateTranspose()
					});
				return factors;
			}
		}
	}
}
