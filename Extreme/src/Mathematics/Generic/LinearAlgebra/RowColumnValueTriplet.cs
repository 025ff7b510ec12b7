namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// Provides access to the row and column index of a component of a
    /// matrix along with the value.
    /// </summary>
    /// <typeparam name="T">
    /// The type of the elements in the matrix.
    /// </typeparam>
    public struct RowColumnValueTriplet<T>
    {
        /// <summary>
        /// The row index of the element.
        /// </summary>
        public readonly int Row;
        /// <summary>
        /// The column index of the element.
        /// </summary>
        public readonly int Column;
        /// <summary>
        /// The value of the component.
        /// </summary>
        public readonly T Value;

        /// <summary>
        /// Internal, so triplets are built only inside the library, for example by the nonzero
        /// enumeration of views.
        /// </summary>
        internal RowColumnValueTriplet(int row, int column, T value)
        {
            Row = row;
            Column = column;
            Value = value;
        }
    }
}
