namespace Extreme.Mathematics.LinearAlgebra
{
    /// <summary>
    /// Provides access to the storage of a vector of real numbers.
    /// </summary>
    public interface IDoubleStorage
    {
        /// <summary>
        /// The elements of the vector are StorageArray[StorageOffset + i * StorageIncrement].
        /// </summary>
        double[] StorageArray { get; }

        int StorageOffset { get; }

        int StorageIncrement { get; }
    }

    /// <summary>
    /// Represents an object that can compute least squares solutions.
    /// </summary>
    public interface ILeastSquaresSolver
    {
        DenseVector LeastSquaresSolve(Vector rightHandSide);

        /// <summary>
        /// When overwrite is true, the right-hand side may be used as working storage.
        /// </summary>
        DenseVector LeastSquaresSolve(DenseVector rightHandSide, bool overwrite);
    }

    /// <summary>
    /// Represents a matrix whose size can be changed.
    /// </summary>
    public interface IResizableMatrix
    {
        /// <summary>
        /// This interface changes the matrix shape in place, unlike operations that return a new
        /// matrix.
        /// </summary>
        void Resize(int rowCount, int columnCount);
        void DeleteRow(int row);
        void DeleteColumn(int column);
        /// <summary>
        /// Removes count consecutive rows starting at row.
        /// </summary>
        void DeleteRows(int row, int count);
        void DeleteColumns(int column, int count);
        void AppendRow();
        void AppendRow(Vector data);
        void AppendColumn();
        void AppendColumn(Vector data);
        void AppendRows(Matrix data);
        void AppendColumns(Matrix data);
        void InsertRow(int index, Vector data);
        void InsertColumn(int index, Vector data);
        void InsertRows(int index, Matrix data);
        void InsertColumns(int index, Matrix data);
        /// <summary>
        /// Replaces count rows starting at index with the rows of data.
        /// </summary>
        void ReplaceRows(int index, int count, Matrix data);
        void ReplaceColumns(int index, int count, Matrix data);
    }
}
