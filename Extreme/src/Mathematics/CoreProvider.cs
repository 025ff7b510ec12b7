using Extreme.Mathematics.Implementation;
using Extreme.Mathematics.SignalProcessing;

namespace Extreme.Mathematics {
    /// <summary>
    /// Defines the interface for core linear algebra providers. This class must
    /// be extended to create a provider instance.
    /// </summary>
    public abstract class CoreProvider : ImplementationProvider {
        /// <summary>
        /// Gets the implementation of linear algebra operations for this provider.
        /// </summary>
        /// <value>
        /// An implemenation of the <see cref="LinearAlgebraOperations{T,C}"/> class for the
        /// current provider.
        /// </value>
        public abstract LinearAlgebraOperations<double, DoubleComplex> LinearAlgebraOperations { get; }

        /// <summary>
        /// Gets the implementation of decomposition operations for this provider.
        /// </summary>
        /// <value>
        /// An implemenation of the <see cref="DecompositionOperations{T,C}"/> class for the
        /// current provider.
        /// </value>
        public abstract DecompositionOperations<double, DoubleComplex> DecompositionOperations { get; }

        /// <summary>
        /// Gets the implementation of array functions for this provider.
        /// </summary>
        public abstract IVectorFunctions<double> ArrayFunctions { get; }

        /// <summary>
        /// Gets the implementation of sparse linear algebra operations
        /// for the provider.
        /// </summary>
        public abstract SparseLinearAlgebraOperations<double, DoubleComplex> SparseBlas { get; }

        /// <summary>
        /// Gets the implementation of fast fourier transform operations
        /// for the provider.
        /// </summary>
        public abstract FftProvider Fft { get; }

        /// <summary>
        /// Returns the implementations added to the provider followed by those it creates.
        /// The FFT provider is asked for only when T can hold one: creating it checks the licence,
        /// which the other features don't.
        /// </summary>
        public override System.Collections.Generic.IEnumerable<T> GetAllImplementations<T>() {
            object[] created = { LinearAlgebraOperations, DecompositionOperations, ArrayFunctions, SparseBlas,
                typeof(T).IsAssignableFrom(typeof(FftProvider)) ? Fft : null };
            return System.Linq.Enumerable.Concat(base.GetAllImplementations<T>(), System.Linq.Enumerable.OfType<T>(created));
        }
    }
}
