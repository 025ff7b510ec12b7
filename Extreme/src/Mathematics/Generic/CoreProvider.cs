using System.Collections.Generic;
using System.Linq;
using Extreme.Mathematics.Implementation;

namespace Extreme.Mathematics.Generic
{
    /// <summary>
    /// Defines the interface for core providers of operations on elements of type T. This class
    /// must be extended to create a provider instance.
    /// </summary>
    public abstract class CoreProvider<T> : ImplementationProvider
    {
        public abstract LinearAlgebraOperations<T, Complex<T>> LinearAlgebraOperations { get; }

        public abstract DecompositionOperations<T, Complex<T>> DecompositionOperations { get; }

        public abstract SparseLinearAlgebraOperations<T, Complex<T>> SparseBlas { get; }

        public abstract Extreme.Mathematics.Generic.SignalProcessing.FftProvider<T> Fft { get; }

        public abstract IVectorFunctions<T> ArrayFunctions { get; }

        /// <summary>
        /// Returns the implementations added to the provider followed by those it creates.
        /// </summary>
        public override IEnumerable<TImplementation> GetAllImplementations<TImplementation>()
        {
            object[] created = { LinearAlgebraOperations, DecompositionOperations, SparseBlas, Fft, ArrayFunctions };
            return base.GetAllImplementations<TImplementation>().Concat(created.OfType<TImplementation>());
        }
    }
}
