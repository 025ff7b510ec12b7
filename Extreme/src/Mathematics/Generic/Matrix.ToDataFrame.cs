using Extreme.Collections;

namespace Extreme.Mathematics.Generic
{
    public abstract partial class Matrix<T>
    {
        /// <summary>
        /// Returns a data frame whose columns are the columns of this matrix, with the specified
        /// row and column keys.
        /// </summary>
        public DataFrame<R, C> ToDataFrame<R, C>(Index<R> rowIndex, Index<C> columnIndex)
        {
            return new DataFrame<R, C>.MatrixBasedDataFrame<T>(this, rowIndex, columnIndex);
        }

        /// <summary>
        /// Returns a data frame whose columns are the columns of this matrix, keyed by the
        /// matrix's row and column labels.
        /// </summary>
        public DataFrame<R, C> ToDataFrame<R, C>()
        {
            return new DataFrame<R, C>.MatrixBasedDataFrame<T>(this);
        }
    }
}
