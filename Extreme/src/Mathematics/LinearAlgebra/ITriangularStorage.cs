namespace Extreme.Mathematics.LinearAlgebra
{
    /// <summary>
    /// A triangular matrix as the storage kernels see it.
    /// </summary>
    internal interface ITriangularStorage
    {
        /// <summary>
        /// The triangle that holds the elements in storage order: for a row-major view it is
        /// the other one.
        /// </summary>
        MatrixTriangle QF { get; }
    }
}
