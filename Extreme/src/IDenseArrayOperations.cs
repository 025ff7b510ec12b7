namespace Extreme
{
    /// <summary>
    /// A sparse vector that works with dense arrays without making a vector of them.
    /// </summary>
    internal interface IDenseArrayOperations<A>
    {
        /// <summary>
        /// Adds factor times this vector to the dense array y.
        /// </summary>
        void AddScaledToArray(A[] y, A factor);

        /// <summary>
        /// The dot product of this vector with the dense array x.
        /// </summary>
        A DotWithArray(A[] x);
    }
}
