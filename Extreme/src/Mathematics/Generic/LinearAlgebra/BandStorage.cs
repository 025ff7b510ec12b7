using Extreme.Collections;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// The elements of a band matrix in LAPACK band layout: each matrix column keeps its column,
    /// and element (row, column) sits at storage row <see cref="UpperBandwidth"/> + row - column,
    /// so each diagonal is a storage row and the main diagonal is row <see cref="UpperBandwidth"/>.
    /// </summary>
    internal sealed class BandStorage<T>
    {
        private readonly int upperBandwidth;
        private readonly Array2D<T> data;

        /// <summary>
        /// Allocates storage for the bands of a matrix with the given number of columns. For an
        /// LU decomposition another <paramref name="lowerBandwidth"/> rows are allocated above the
        /// bands, where the factorization puts the fill-in; <see cref="Data"/> starts below them.
        /// </summary>
        public BandStorage(int columnCount, int lowerBandwidth, int upperBandwidth, bool allocateForLUDecomposition)
        {
            int extra = allocateForLUDecomposition ? lowerBandwidth : 0;
            int rows = extra + lowerBandwidth + upperBandwidth + 1;
            this.upperBandwidth = upperBandwidth;
            this.data = new Array2D<T>(new T[rows * columnCount], extra, rows);
        }

        /// <summary>
        /// Shares the given storage, whose row <paramref name="upperBandwidth"/> holds the main
        /// diagonal.
        /// </summary>
        public BandStorage(int upperBandwidth, Array2D<T> data)
        {
            this.upperBandwidth = upperBandwidth;
            this.data = data;
        }

        /// <summary>
        /// Shares the given array, read from <paramref name="offset"/> with a column stride of
        /// <paramref name="leadingDimension"/>.
        /// </summary>
        public BandStorage(int upperBandwidth, T[] values, int offset, int leadingDimension)
            : this(upperBandwidth, new Array2D<T>(values, offset, leadingDimension))
        {
        }

        /// <summary>The storage row of the main diagonal.</summary>
        public int UpperBandwidth
        {
            get { return upperBandwidth; }
        }

        /// <summary>The stored bands, starting at the top super-diagonal.</summary>
        public Array2D<T> Data
        {
            get { return data; }
        }

        /// <summary>
        /// The elements of matrix row <paramref name="row"/> from <paramref name="column"/> on:
        /// each next column is one storage row up and one column on.
        /// </summary>
        public ArraySlice<T> RowSlice(int row, int column)
        {
            return data.VectorFrom(upperBandwidth + row - column, column, data.LeadingDimension - 1);
        }

        /// <summary>
        /// The elements of matrix column <paramref name="column"/> from <paramref name="row"/>
        /// on: consecutive storage positions.
        /// </summary>
        public ArraySlice<T> ColumnSlice(int row, int column)
        {
            return data.VectorFrom(upperBandwidth + row - column, column, 1);
        }

        /// <summary>
        /// A copy that shares nothing with this storage.
        /// </summary>
        public BandStorage<T> Clone()
        {
            return new BandStorage<T>(upperBandwidth, data.Clone());
        }
    }
}
