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
        /// <summary>
        /// Created on first use: the FFT provider checks the licence when it is constructed.
        /// </summary>
        private FftProvider fft;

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

        public override FftProvider Fft
        {
            get
            {
                if (fft == null) fft = new ManagedFftProvider();
                return fft;
            }
        }
    }
}
