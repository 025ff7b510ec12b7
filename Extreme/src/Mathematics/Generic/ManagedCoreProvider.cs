using System;
using Extreme.Mathematics.Generic.LinearAlgebra.Implementation;

[assembly: Extreme.ImplementationProvider(typeof(Extreme.Mathematics.Generic.ManagedCoreProvider<>))]

namespace Extreme.Mathematics.Generic
{
    #region Classes

    /// <summary>
    /// Provides functionality implemented in C#.
    /// </summary>
    /// <typeparam name="T">Type of elements.</typeparam>
    public class ManagedCoreProvider<T> : CoreProvider<T>
    {
        #region Public methods

        Extreme.Mathematics.Generic.LinearAlgebra.Implementation.GenericBlas<T> LinearAlgebraOperations_CSharp;
        Extreme.Mathematics.Generic.LinearAlgebra.Implementation.GenericLapack<T> DecompositionOperations_CSharp;
        Extreme.Mathematics.Implementation.IVectorFunctions<T> arrayFunctions_CSharp;
        /// <summary>
        /// Typed by T and Complex&lt;T&gt;, so for a real T it also serves operations that mix real
        /// and complex values.
        /// </summary>
        Extreme.Mathematics.Implementation.SparseLinearAlgebraOperations<T, Complex<T>> sparseBlas_CSharp;
        /// <summary>
        /// Never set by this class; it stays null until the internal InnerProvider setter assigns
        /// it.
        /// </summary>
        CoreProvider<T> innerProvider;


        /// <summary>
        /// Initializes a new <see cref="ManagedCoreProvider{T}"></see> object.
        /// </summary>
        public ManagedCoreProvider()
        {
            // Created first, before the complex-type check, because element-wise array functions
            // are supported for every T.
            arrayFunctions_CSharp = new ManagedArrayFunctions<T>(false);
            // For Complex<T> element types the constructor stops here, so the linear algebra,
            // decomposition and sparse properties return null; only ArrayFunctions is available
            // for complex numbers.
            if (typeof(T).IsGenericType && typeof(T).GetGenericTypeDefinition() == typeof(Complex<>))
                return;
            LinearAlgebraOperations_CSharp = new GenericBlas<T>();
            DecompositionOperations_CSharp = new GenericLapack<T>();
            sparseBlas_CSharp = new GenericSparseLinearAlgebraOperations<T>();
        }


        /// <summary>
        /// Gets or sets an associated core provider.
        /// </summary>
        internal CoreProvider<T> InnerProvider
        {
            get { return innerProvider; }
            set { innerProvider = value; }
        }


        /// <summary>
        /// Gets the linear algebra operations provided by the managed code core.
        /// </summary>
        /// <value>A <see cref="Extreme.Mathematics.Generic.LinearAlgebra.Implementation.GenericBlas{T}" /> object.</value>
        public override Extreme.Mathematics.Implementation.LinearAlgebraOperations<T, Complex<T>> LinearAlgebraOperations
        {
            // Returns null when T is Complex<>, because the constructor skips creating this
            // object.
            get { return LinearAlgebraOperations_CSharp; }
        }


        /// <summary>
        /// Gets an object providing linear algebra decomposition operations.
        /// </summary>
        /// <value>A <see cref="Extreme.Mathematics.Generic.LinearAlgebra.Implementation.GenericLapack{T}"/> object.</value>
        public override Extreme.Mathematics.Implementation.DecompositionOperations<T, Complex<T>> DecompositionOperations
        {
            get { return DecompositionOperations_CSharp; }
        }


        /// <summary>
        /// Gets an object providing sparse linear algebra operations.
        /// </summary>
        /// <value>A <see cref="Extreme.Mathematics.Implementation.SparseLinearAlgebraOperations{T,CT}"/> object.</value>
        public override Extreme.Mathematics.Implementation.SparseLinearAlgebraOperations<T, Complex<T>> SparseBlas
        {
            // Returns null when T is Complex<>, as no sparse operations are created for complex
            // element types.
            get { return sparseBlas_CSharp; }
        }


        /// <summary>
        /// Gets an object providing FFT operations.
        /// </summary>
        /// <value>An <see cref="Extreme.Mathematics.Generic.SignalProcessing.FftProvider{T}"/> object.</value>
        public override Extreme.Mathematics.Generic.SignalProcessing.FftProvider<T> Fft
        {
            // No Fourier transform implementation exists in managed code, so callers always
            // receive null and must check for it or use another provider.
            get { return null; }
        }


        /// <summary>
        /// Gets a provider of functions on standard array types.
        /// </summary>
        /// <value>An <see cref="Extreme.Mathematics.Implementation.IVectorFunctions{T}" /> that can perform various element operations
        /// on standard arrays.</value>
        public override Extreme.Mathematics.Implementation.IVectorFunctions<T> ArrayFunctions
        {
            get { return arrayFunctions_CSharp; }
        }
        #endregion
    }

    #endregion
}
