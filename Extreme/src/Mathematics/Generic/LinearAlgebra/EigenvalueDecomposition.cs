/*
 * Base class for eigenvalue decompositions of square matrices. The constructor rejects null and
 * non-square input. Each result property runs Decompose before it returns the value that a
 * subclass stored through the protected setter. The determinant is the product of the eigenvalues.
 * The inverse and the solves go to the original matrix, not to the factors, and Factors throws
 * unless a subclass overrides it.
 */
using Extreme.Mathematics;
using Extreme.Mathematics.Generic.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra;
using System;
using System.Collections.ObjectModel;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
	public abstract class EigenvalueDecomposition<T> : Decomposition<T>
	{
		public EigenvalueDecomposition(Matrix<T> matrix, bool overwrite): base(matrix, overwrite)
		{
			if (object.ReferenceEquals(matrix, null))
				throw new ArgumentNullException("matrix");
			matrix.CheckSquare();
		}

		bool hasComplexEigenvalues = false;
		public bool HasComplexEigenvalues
		{
			get
			{
				Decompose();
				return hasComplexEigenvalues;
			}
			protected set
			{
				hasComplexEigenvalues = value;
			}
		}

		Matrix<T> eigenvectors;
		public Matrix<T> Eigenvectors
		{
			get
			{
				Decompose();
				return eigenvectors;
			}
			protected set
			{
				eigenvectors = value;
			}
		}

		Vector<T> eigenvalues;
		public Vector<T> Eigenvalues
		{
			get
			{
				Decompose();
				return eigenvalues;
			}
			protected set
			{
				eigenvalues = value;
			}
		}

		public override T GetDeterminant()
		{
			Decompose();
			// Reads the field directly, since Decompose has just filled it.
			return eigenvalues.Product();
		}

		public override Matrix<T> GetInverse(bool overwrite)
		{
			return BaseMatrix.GetInverse();
		}

		public override Vector<T> SolveInto(TransposeOperation operation, Vector<T> rightHandSide, Vector<T> result)
		{
			return BaseMatrix.SolveInto(operation, rightHandSide, result);
		}

		public override Matrix<T> SolveInto(TransposeOperation operation, Matrix<T> rightHandSide, Matrix<T> result)
		{
			return BaseMatrix.SolveInto(operation, rightHandSide, result);
		}

		public override ReadOnlyCollection<Matrix<T>> Factors
		{
			get { throw new NotSupportedException(); }
		}
	}
}
