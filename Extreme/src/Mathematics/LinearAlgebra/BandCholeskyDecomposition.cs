namespace Extreme.Mathematics.LinearAlgebra
{
    /// <summary>
    /// The Cholesky decomposition of a symmetric band matrix, factored through a dense copy.
    /// </summary>
    internal sealed class BandCholeskyDecomposition : CholeskyDecomposition
    {
        public BandCholeskyDecomposition(BandMatrix matrix, bool overwrite)
            : base(matrix.ToDenseMatrix(), true)
        {
        }
    }
}
