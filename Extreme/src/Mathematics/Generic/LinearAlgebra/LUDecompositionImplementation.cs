/*
 * Holds the LU state shared by the partial files: dense working matrix, its raw factored storage,
 * pivots, one-norm and singularity tolerance.
 */
using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    internal partial class LUDecompositionImplementation<A> : LUDecomposition<A>
    {
        private DenseMatrix<A> luMatrix;
        private PivotVector pivots;
        private A oneNorm;
        private A singularityTolerance;
        private Array2D<A> luStorage;
    }
}
