using Extreme.Mathematics.Implementation;
using Extreme.Mathematics.Generic.SignalProcessing;

namespace Extreme.Mathematics.Generic
{
    /// <summary>
    /// Gives access to the implementations of the supported features for elements of type T.
    /// </summary>
    /// <remarks>
    /// Each feature's active implementation is kept by its own ImplementationManager
    /// instantiation, so switching one feature leaves the others unchanged.
    /// </remarks>
    public static class CoreImplementations<T>
    {
        /// <summary>
        /// Gets or sets the BLAS operations on real elements of type T and on complex numbers
        /// with components of type T.
        /// </summary>
        public static LinearAlgebraOperations<T, Complex<T>> Blas
        {
            get { return ImplementationManager<LinearAlgebraOperations<T, Complex<T>>>.Current; }
            set { ImplementationManager<LinearAlgebraOperations<T, Complex<T>>>.Current = value; }
        }

        /// <summary>
        /// Gets or sets the linear algebra operations on elements of type T.
        /// </summary>
        public static ILinearAlgebraOperations<T> LinearAlgebra
        {
            get { return ImplementationManager<ILinearAlgebraOperations<T>>.Current; }
            set { ImplementationManager<ILinearAlgebraOperations<T>>.Current = value; }
        }

        /// <summary>
        /// Gets or sets the matrix decompositions.
        /// </summary>
        public static DecompositionOperations<T, Complex<T>> Decompositions
        {
            get { return ImplementationManager<DecompositionOperations<T, Complex<T>>>.Current; }
            set { ImplementationManager<DecompositionOperations<T, Complex<T>>>.Current = value; }
        }

        /// <summary>
        /// Gets or sets the element-wise vector functions.
        /// </summary>
        public static IVectorFunctions<T> VectorFunctions
        {
            get { return ImplementationManager<IVectorFunctions<T>>.Current; }
            set { ImplementationManager<IVectorFunctions<T>>.Current = value; }
        }

        /// <summary>
        /// Gets or sets the sparse linear algebra operations.
        /// </summary>
        public static ISparseLinearAlgebraOperations<T> SparseBlas
        {
            get { return ImplementationManager<ISparseLinearAlgebraOperations<T>>.Current; }
            set { ImplementationManager<ISparseLinearAlgebraOperations<T>>.Current = value; }
        }

        /// <summary>
        /// Gets or sets the provider of fast Fourier transforms.
        /// </summary>
        public static FftProvider<T> Fft
        {
            get { return ImplementationManager<FftProvider<T>>.Current; }
            set { ImplementationManager<FftProvider<T>>.Current = value; }
        }
    }
}
