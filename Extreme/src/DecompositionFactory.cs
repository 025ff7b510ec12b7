using Extreme.Mathematics.Generic.LinearAlgebra;
namespace Extreme
{
  /// <summary>
  /// Maps each matrix kind to its decomposition type. Callers use the shared Instance.
  /// </summary>
  [System.Diagnostics.DebuggerDisplay("{Name}")]
  internal class DecompositionFactory<A>
		{
			/// <summary>
			/// Initializes a new instance of the <see cref="DecompositionFactory{A}"/> class.
			/// </summary>
			public DecompositionFactory()
			{
			}

			/// <summary>
			/// The one and only instance of this class.
			/// </summary>
			public static readonly DecompositionFactory<A> Instance = CreateInstance();

			/// <summary>
			/// Creates the singleton instance of this class using the correct implementation.
			/// </summary>
			/// <returns>An instance of <see cref="DecompositionFactory&lt;A&gt;"/>.</returns>
			private static DecompositionFactory<A> CreateInstance()
			{
				// For Complex<T>, the instance is ComplexDecompositionFactory<T>, created by reflection. ComplexDecompositionFactory<T> must derive
				// from this factory for Complex<T> and have a public parameterless constructor, or
				// the creation or cast fails.
				if (typeof(A).IsGenericType && typeof(A).GetGenericTypeDefinition() == typeof(Mathematics.Complex<>))
				{
					var aprovider = typeof(ComplexDecompositionFactory<>).MakeGenericType(typeof(A).GetGenericArguments());
					return (DecompositionFactory<A>)System.Activator.CreateInstance(aprovider);
				}
				else
					return new DecompositionFactory<A>();
			}

			/// <summary>
			/// Gets the name of this implementation provider.
			/// </summary>
			/// <value>A string describing the implementation.</value>
			public virtual string Name
			{
				get { return "Matrix decompositions."; }
			}

			/// <summary>
			/// Gets the processor architecture for which this provides support.
			/// </summary>
			/// <value>The processor architecture.</value>
			public virtual System.Reflection.ProcessorArchitecture Architecture
			{
				get { return System.Reflection.ProcessorArchitecture.MSIL; }
			}

			/// <summary>
			/// Returns the correct type of this instance.
			/// </summary>
			public System.Type Type
			{
				// Always reports the base factory type, even when the instance is a ComplexDecompositionFactory subtype.
				get { return typeof(DecompositionFactory<A>); }
			}

			#region Dense matrix decompositions

			public virtual Mathematics.Generic.LinearAlgebra.LUDecomposition<A> CreateLU(Mathematics.Generic.Matrix<A> matrix, bool overwrite)
			{
				return new LUDecompositionImplementation<A>(matrix, overwrite);
			}

			public virtual Mathematics.Generic.LinearAlgebra.CholeskyDecomposition<A> CreateCholesky(Mathematics.Generic.Matrix<A> matrix, bool overwrite)
			{
				// Cholesky accepts only a SymmetricMatrix. Any other matrix throws an
				// ArgumentException without a message.
				Mathematics.Generic.LinearAlgebra.SymmetricMatrix<A> symmetric = matrix as Mathematics.Generic.LinearAlgebra.SymmetricMatrix<A>;
				if (System.Object.ReferenceEquals(symmetric, null))
					throw new System.ArgumentException();

				return new CholeskyDecompositionImplementation<A>(symmetric, overwrite);
			}

			public virtual Mathematics.Generic.LinearAlgebra.IndefiniteDecomposition<A> CreateSymmetricIndefinite(Mathematics.Generic.Matrix<A> matrix, bool overwrite)
			{
				return new IndefiniteDecompositionImplementation<A>(matrix, overwrite);
			}

			/// <summary>
			/// The base factory uses the same IndefiniteDecompositionImplementation type for symmetric and Hermitian indefinite
			/// matrices.
			/// </summary>
			public virtual Mathematics.Generic.LinearAlgebra.IndefiniteDecomposition<A> CreateHermitianIndefinite(Mathematics.Generic.Matrix<A> matrix, bool overwrite)
			{
				return new IndefiniteDecompositionImplementation<A>(matrix, overwrite);
			}

			public virtual Mathematics.Generic.LinearAlgebra.QRDecomposition<A> CreateQR(Mathematics.Generic.Matrix<A> matrix, bool overwrite)
			{
				// QR, SVD and the general eigenvalue path all convert the input with AsDenseMatrix
				// first.
				return new QRDecompositionImplementation<A>(matrix.AsDenseMatrix(), overwrite);
			}

			public virtual Mathematics.Generic.LinearAlgebra.EigenvalueDecomposition<A> CreateEigenvalue(Mathematics.Generic.Matrix<A> matrix, bool overwrite)
			{
				// Symmetric matrices go to PN without conversion. All others go to GN after dense
				// conversion.
				Mathematics.Generic.LinearAlgebra.SymmetricMatrix<A> symmetric = matrix as Mathematics.Generic.LinearAlgebra.SymmetricMatrix<A>;
				if (!System.Object.ReferenceEquals(symmetric, null))
					return new SymmetricEigenvalueDecomposition<A>(symmetric, overwrite);
				else
					return new NonsymmetricEigenvalueDecompositionConcreteForDense<A>(matrix.AsDenseMatrix(), overwrite);
			}

			public virtual Mathematics.Generic.LinearAlgebra.SingularValueDecomposition<A> CreateSingularValue(Mathematics.Generic.Matrix<A> matrix, Mathematics.LinearAlgebra.SingularValueDecompositionFactors factors, bool overwrite)
			{
				return new SingularValueDecompositionImplementation<A>(matrix.AsDenseMatrix(), factors, overwrite);
			}
			#endregion

			#region Band matrix decompositions

			public virtual Mathematics.Generic.LinearAlgebra.LUDecomposition<A> CreateBandLU(Mathematics.Generic.LinearAlgebra.BandMatrix<A> matrix, bool overwrite)
			{
				return new BandLUDecomposition<A>(matrix, overwrite);
			}

			public virtual Mathematics.Generic.LinearAlgebra.CholeskyDecomposition<A> CreateBandCholesky(Mathematics.Generic.LinearAlgebra.BandMatrix<A> matrix, bool overwrite)
			{
				return new BandCholeskyDecomposition<A>(matrix, overwrite);
			}
			#endregion

			#region Sparse matrix decompositions

			public virtual Mathematics.Generic.LinearAlgebra.LUDecomposition<A> CreateSparseLU(Mathematics.Generic.LinearAlgebra.SparseMatrix<A> matrix, bool overwrite)
			{
				return new SparseLUDecomposition<A>(matrix, overwrite);
			}

			public virtual Mathematics.Generic.LinearAlgebra.CholeskyDecomposition<A> CreateSparseCholesky(Mathematics.Generic.LinearAlgebra.SparseCompressedColumnMatrix<A> matrix, bool overwrite)
			{
				return new SparseCholeskyDecomposition<A>(matrix, overwrite);
			}
			#endregion

			#region Triangular matrix decomposition

			public virtual TriangularDecomposition<A> CreateTriangular(Mathematics.Generic.LinearAlgebra.TriangularMatrix<A> triangle, bool overwrite)
			{
				// The triangular matrix is passed through as is. Its decomposition needs no
				// factoring step.
				return new TriangularDecomposition<A>(triangle, overwrite);
			}
			#endregion
		}
}
