namespace Extreme.Mathematics
{
    /// <summary>
    /// An object with a number of rows and a number of columns, such as a matrix or a linear
    /// operator.
    /// </summary>
    public interface HasDimensions
    {
        int RowCount { get; }

        int ColumnCount { get; }
    }

    /// <summary>
    /// A matrix of any element type.
    /// </summary>
    public interface IMatrix : HasDimensions
    {
    }
}
