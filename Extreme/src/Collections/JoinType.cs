namespace Extreme.Collections
{
    /// <summary>
    /// Specifies how the keys of two collections are combined in a join.
    /// </summary>
    public enum JoinType
    {
        /// <summary>The keys of the left collection.</summary>
        Left,
        /// <summary>The keys of the right collection.</summary>
        Right,
        /// <summary>The keys found in both collections.</summary>
        Inner,
        /// <summary>The keys found in either collection.</summary>
        Outer
    }
}
