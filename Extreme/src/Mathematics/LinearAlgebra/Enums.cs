namespace Extreme.Mathematics.LinearAlgebra
{
    /// <summary>
    /// Specifies how a vector or matrix is cloned.
    /// </summary>
    public enum CloningMethod
    {
        /// <summary>
        /// An exact copy is made.
        /// </summary>
        Exact = 0,

        /// <summary>
        /// The nonzero elements of the copy are writable.
        /// </summary>
        NonzeroElementsWritable = 1,

        /// <summary>
        /// All elements of the copy are writable.
        /// </summary>
        AllElementsWritable = 2,

        /// <summary>
        /// Only the shape is copied.
        /// </summary>
        ShapeOnly = 3,

        /// <summary>
        /// This alias shares value 1 with NonzeroElementsWritable, so the two names are
        /// interchangeable when compared or stored.
        /// </summary>
        [System.Obsolete("Use NonzeroElementsWritable instead.")]
        NonzeroComponentsWritable = 1,

        /// <summary>
        /// This alias shares value 2 with AllElementsWritable.
        /// </summary>
        [System.Obsolete("Use AllElementsWritable instead.")]
        AllComponentsWritable = 2,
    }

    /// <summary>
    /// Specifies the method used to compute a least squares solution.
    /// </summary>
    public enum LeastSquaresSolutionMethod
    {
        /// <summary>
        /// The values are explicit, so reordering the members does not change what stored numbers
        /// mean.
        /// </summary>
        QRDecomposition = 0,
        NormalEquations = 1,
        SingularValueDecomposition = 2,
        NonNegative = 3,
    }

    /// <summary>
    /// Specifies which factors of a singular value decomposition are computed.
    /// </summary>
    public enum SingularValueDecompositionFactors
    {
        /// <summary>
        /// The values are fixed integers. Thin is 7, which is distinct from All (3).
        /// </summary>
        SingularValues = 0,
        LeftSingularVectors = 1,
        RightSingularVectors = 2,
        All = 3,
        Thin = 7,
    }
}
