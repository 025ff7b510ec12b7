using Extreme.Mathematics.LinearAlgebra;

namespace Extreme
{
    /// <summary>
    /// A sparse LU decomposition that solves for a sparse right-hand side into a given vector.
    /// </summary>
    internal interface ISparseSingularLUDecomposition
    {
        DenseVector Solve(SparseVector rightHandSide, DenseVector solution);
    }
}
