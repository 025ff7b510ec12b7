using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme
{
    /// <summary>
    /// The labels of the rows and columns of a matrix or other linear operator. Instances do not
    /// change: each change gives a new instance, so operators can share one.
    /// </summary>
    internal sealed class OperatorLabels<T>
    {
        private readonly IIndex rowIndex;
        private readonly IIndex columnIndex;

        /// <summary>No labels.</summary>
        internal static readonly OperatorLabels<T> None = new OperatorLabels<T>(null, null);

        private OperatorLabels(IIndex rowIndex, IIndex columnIndex)
        {
            this.rowIndex = rowIndex;
            this.columnIndex = columnIndex;
        }

        /// <summary>The row labels, or <c>null</c>.</summary>
        internal IIndex get_RowIndex()
        {
            return rowIndex;
        }

        /// <summary>The column labels, or <c>null</c>.</summary>
        internal IIndex get_ColumnIndex()
        {
            return columnIndex;
        }

        /// <summary>The same labels with other row labels.</summary>
        internal OperatorLabels<T> WithRowIndex(IIndex rowIndex)
        {
            return new OperatorLabels<T>(rowIndex, columnIndex);
        }

        /// <summary>The same labels with other column labels.</summary>
        internal OperatorLabels<T> WithColumnIndex(IIndex columnIndex)
        {
            return new OperatorLabels<T>(rowIndex, columnIndex);
        }

        /// <summary>Labels with the given row and column labels.</summary>
        internal OperatorLabels<T> ReplaceIndices(IIndex rowIndex, IIndex columnIndex)
        {
            return new OperatorLabels<T>(rowIndex, columnIndex);
        }

        /// <summary>The same as <see cref="ReplaceIndices"/>.</summary>
        internal OperatorLabels<T> WithIndexes(IIndex rowIndex, IIndex columnIndex)
        {
            return ReplaceIndices(rowIndex, columnIndex);
        }

        /// <summary>
        /// The value of an element that has no source, such as a row or column added by
        /// reindexing: NaN where the element type has it, otherwise the default value.
        /// </summary>
        internal T BB
        {
            get { return Operations<T>.SupportsIeee ? Operations<T>.NaN : default(T); }
        }
    }
}
