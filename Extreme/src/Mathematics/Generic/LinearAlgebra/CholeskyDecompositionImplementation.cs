/*
 * Declares the Cholesky state shared by the other partial files: the one-norm saved before
 * factoring and the cached factor list.
 */
using System.Collections.ObjectModel;
using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    internal sealed partial class CholeskyDecompositionImplementation<A> : CholeskyDecomposition<A>
    {
        private A oneNorm;
        private ReadOnlyCollection<Matrix<A>> factorList;
    }
}
