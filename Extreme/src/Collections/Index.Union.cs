namespace Extreme.Collections
{
    public static partial class Index
    {
        /// <summary>
        /// Joins two indexes: the keys of the join, with the position of each key in
        /// <paramref name="left"/> and in <paramref name="right"/> (-1 where it is absent).
        /// </summary>
        internal static JoinTable<T> Union<T>(Index<T> left, Index<T> right, JoinType joinType)
        {
            ArgumentCheck.NotNull(left, "left");
            ArgumentCheck.NotNull(right, "right");
            return JoinTable<T>.Create(left, right, joinType);
        }
    }
}
