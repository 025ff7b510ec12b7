namespace Extreme.Mathematics.LinearAlgebra.IO
{
    /// <summary>
    /// Specifies the matrix storage format.
    /// </summary>
    public enum MatrixStorageFormat
    {
        /// <summary>
        /// The values are explicit, so stored format codes stay meaningful if members are
        /// reordered.
        /// </summary>
        DelimitedText = 0,
        FixedWidthText = 1,
        MatrixMarket = 2,
        Matlab = 3,
    }
}
