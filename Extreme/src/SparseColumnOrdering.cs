namespace Extreme
{
    /// <summary>
    /// The column ordering that a sparse LU decomposition applies before it factors: the natural
    /// order, or the fill-reducing minimum degree ordering of AᵀA.
    /// </summary>
    internal enum SparseColumnOrdering
    {
        Natural = 0,
        MinimumDegreeAtA = 1,
    }
}
