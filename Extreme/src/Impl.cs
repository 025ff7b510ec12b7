namespace Extreme
{
    using Extreme.Collections;

    /// <summary>
    /// The storage of a table's columns, whichever way they are held: a matrix
    /// (<see cref="ImplMatrix{T}"/>) or a list of vectors (<see cref="ColumnListStorage"/>).
    /// </summary>
    internal interface Impl
    {
        /// <summary>
        /// Puts a column in the place of the column at the specified position, and returns the
        /// storage that holds the result.
        /// </summary>
        Impl SetColumn(IVector column, int index);
    }
}
