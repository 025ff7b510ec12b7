using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme
{
    /// <summary>
    /// The labels of the rows and columns of a matrix or other linear operator. Instances do not
    /// change: each change gives a new instance, so operators can share one.
    /// </summary>
    internal sealed class BE<T>
    {
        private readonly IIndex rowIndex;
        private readonly IIndex columnIndex;

        /// <summary>No labels.</summary>
        internal static readonly BE<T> cp = new BE<T>(null, null);

        private BE(IIndex rowIndex, IIndex columnIndex)
        {
            this.rowIndex = rowIndex;
            this.columnIndex = columnIndex;
        }

        /// <summary>The row labels, or <c>null</c>.</summary>
        internal IIndex get_V()
        {
            return rowIndex;
        }

        /// <summary>The column labels, or <c>null</c>.</summary>
        internal IIndex get_Z()
        {
            return columnIndex;
        }

        /// <summary>The same labels with other row labels.</summary>
        internal BE<T> EB(IIndex rowIndex)
        {
            return new BE<T>(rowIndex, columnIndex);
        }

        /// <summary>The same labels with other column labels.</summary>
        internal BE<T> FB(IIndex columnIndex)
        {
            return new BE<T>(rowIndex, columnIndex);
        }

        /// <summary>Labels with the given row and column labels.</summary>
        internal BE<T> ReplaceIndices(IIndex rowIndex, IIndex columnIndex)
        {
            return new BE<T>(rowIndex, columnIndex);
        }

        /// <summary>The same as <see cref="ReplaceIndices"/>.</summary>
        internal BE<T> WithIndexes(IIndex rowIndex, IIndex columnIndex)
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
