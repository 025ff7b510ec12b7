using Extreme.Mathematics.Implementation;
using Extreme.Mathematics.LinearAlgebra.Implementation;
using Extreme.Mathematics.SignalProcessing;

[assembly: Extreme.ImplementationProvider(typeof(Extreme.Mathematics.ManagedCoreProvider))]

namespace Extreme.Mathematics
{
    /// <summary>
    /// Provides the double and complex operations implemented in C#.
    /// </summary>
    public class ManagedCoreProvider : CoreProvider
    {
        private readonly LinearAlgebraOperations<double, DoubleComplex> linearAlgebraOperations = new ManagedDoubleLinearAlgebraOperations();
        private readonly DecompositionOperations<double, DoubleComplex> decompositionOperations = new ManagedLapack();
        private readonly IVectorFunctions<double> arrayFunctions = new ManagedArrayFunctions(false);
        private readonly SparseLinearAlgebraOperations<double, DoubleComplex> sparseBlas = new ManagedSparseLinearAlgebraOperations();

        public override LinearAlgebraOperations<double, DoubleComplex> LinearAlgebraOperations
        {
            get { return linearAlgebraOperations; }
        }

        public override DecompositionOperations<double, DoubleComplex> DecompositionOperations
        {
            get { return decompositionOperations; }
        }

        public override IVectorFunctions<double> ArrayFunctions
        {
            get { return arrayFunctions; }
        }

        public override SparseLinearAlgebraOperations<double, DoubleComplex> SparseBlas
        {
            get { return sparseBlas; }
        }

        /// <summary>
        /// No Fourier transform provider is implemented in managed code; this is null.
        /// </summary>
        public override FftProvider Fft
        {
            get { return null; }
        }
    }
}
