namespace Extreme.Collections
{
    /// <summary>
    /// A data frame whatever the types of its row and column keys.
    /// </summary>
    public interface IDataFrame
    {
        /// <summary>Gets the number of rows.</summary>
        int RowCount { get; }

        /// <summary>Gets the keys of the rows.</summary>
        IIndex RowIndex { get; }

        /// <summary>Gets the keys of the columns.</summary>
        IIndex ColumnIndex { get; }

        /// <summary>Returns the column with the specified key.</summary>
        IVector GetColumn<A>(A key);
    }
}
