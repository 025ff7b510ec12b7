namespace Extreme.Mathematics
{
    /// <summary>
    /// Specifies a triangle of a matrix: which part holds the elements, or is stored.
    /// </summary>
    public enum MatrixTriangle
    {
        Upper = 0,
        Lower = 1,
        /// <summary>
        /// Both triangles: the full matrix.
        /// </summary>
        Both = 2,
    }

    /// <summary>
    /// Specifies whether the diagonal of a triangular matrix is all ones and is not stored.
    /// </summary>
    public enum MatrixDiagonal
    {
        NonUnitDiagonal = 0,
        UnitDiagonal = 1,
    }

    /// <summary>
    /// Specifies the dimension of a vector or matrix that an argument did not match.
    /// </summary>
    public enum DimensionType
    {
        Unknown = 0,
        Row = 1,
        Column = 2,
        Length = 3,
    }

    /// <summary>
    /// Specifies on which side of the other operand a matrix is applied.
    /// </summary>
    public enum MatrixOperationSide
    {
        Left = 0,
        Right = 1,
    }

    /// <summary>
    /// Specifies a matrix norm. The value 0 has no member; callers treat it as the Frobenius norm.
    /// </summary>
    public enum MatrixNorm
    {
        OneNorm = 1,
        InfinityNorm = 2,
        Frobenius = 3,
        /// <summary>
        /// Another name for Frobenius.
        /// </summary>
        FrobeniusNorm = 3,
        /// <summary>
        /// The largest absolute value of an element.
        /// </summary>
        Maximum = 4,
    }

    /// <summary>
    /// Specifies the order in which the elements of a matrix are stored.
    /// </summary>
    public enum MatrixElementOrder
    {
        ColumnMajor = 0,
        RowMajor = 1,
    }

    /// <summary>
    /// Specifies what a vector or matrix view may do with the storage it is taken from.
    /// </summary>
    public enum Intent
    {
        /// <summary>
        /// The view shares the storage and cannot be written.
        /// </summary>
        ReadOnly = 0,
        /// <summary>
        /// The view shares the storage; writes reach the original.
        /// </summary>
        Writable = 1,
        /// <summary>
        /// The view gets its own copy of the values.
        /// </summary>
        Copy = 2,
    }

    /// <summary>
    /// Specifies the structure of a matrix.
    /// </summary>
    public enum MatrixStructure
    {
        General = 0,
        Symmetric = 1,
        Hermitian = 2,
        SkewSymmetric = 3,
        UpperTriangular = 4,
        LowerTriangular = 5,
        Diagonal = 6,
    }

    /// <summary>
    /// Specifies an operation applied to a matrix before it is used. The values are bits:
    /// Transpose is 1, Conjugate is 2, and ConjugateTranspose is 1 | 2, so <c>op ^ Transpose</c>
    /// toggles the transpose and <c>(op &amp; Transpose) == 0</c> means no transpose.
    /// </summary>
    public enum TransposeOperation
    {
        None = 0,
        Transpose = 1,
        Conjugate = 2,
        ConjugateTranspose = 3,
    }

    /// <summary>
    /// Specifies where the element that is one lies in a unit vector.
    /// </summary>
    public enum UnitPosition
    {
        None = 0,
        Start = 1,
        End = 2,
    }
}
