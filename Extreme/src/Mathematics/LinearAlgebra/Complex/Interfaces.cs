namespace Extreme.Mathematics.LinearAlgebra.Complex
{
    /// <summary>
    /// Represents an object that can compute complex least squares solutions.
    /// </summary>
    public interface IComplexLeastSquaresSolver
    {
        ComplexDenseVector LeastSquaresSolve(ComplexVector rightHandSide);

        /// <summary>
        /// When overwrite is true, the right-hand side may be used as working storage.
        /// </summary>
        ComplexDenseVector LeastSquaresSolve(ComplexDenseVector rightHandSide, bool overwrite);
    }

    /// <summary>
    /// Provides access to the storage of a vector of complex numbers.
    /// </summary>
    public interface IComplexStorage
    {
        /// <summary>
        /// The elements of the vector are StorageArray[StorageOffset + i * StorageIncrement].
        /// </summary>
        DoubleComplex[] StorageArray { get; }

        int StorageOffset { get; }

        int StorageIncrement { get; }
    }
}
