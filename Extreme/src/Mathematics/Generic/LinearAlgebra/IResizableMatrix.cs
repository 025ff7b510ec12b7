namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// A matrix whose shape can be changed in place: rows and columns added, inserted, replaced
    /// or removed.
    /// </summary>
    public interface IResizableMatrix<T>
    {
        /// <summary>
        /// Changes the number of rows and columns; elements inside the new shape keep their
        /// values and new ones are zero.
        /// </summary>
        void Resize(int rowCount, int columnCount);
        void DeleteRow(int row);
        void DeleteColumn(int column);
        /// <summary>
        /// Removes <paramref name="count"/> consecutive rows starting at <paramref name="row"/>.
        /// </summary>
        void DeleteRows(int row, int count);
        void DeleteColumns(int column, int count);
        void AppendRow();
        void AppendRow(Vector<T> values);
        void AppendColumn();
        void AppendColumn(Vector<T> values);
        void AppendRows(Matrix<T> values);
        void AppendColumns(Matrix<T> values);
        void InsertRow(int index, Vector<T> values);
        void InsertColumn(int index, Vector<T> values);
        void InsertRows(int index, Matrix<T> values);
        void InsertColumns(int index, Matrix<T> values);
        /// <summary>
        /// Replaces <paramref name="count"/> rows starting at <paramref name="index"/> with the
        /// rows of <paramref name="values"/>.
        /// </summary>
        void ReplaceRows(int index, int count, Matrix<T> values);
        void ReplaceColumns(int index, int count, Matrix<T> values);
    }
}
