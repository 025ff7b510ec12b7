using System;
using System.Collections.Generic;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// Provides access to the contents of a <see cref="Matrix{T}" /> by row.
    /// </summary>
    [System.Diagnostics.DebuggerTypeProxy(typeof(RowCollection<>.DebugView))]
    [System.Diagnostics.DebuggerDisplay("RowCollection, count={Count}")]
    public struct RowCollection<T> : ICollection<Vector<T>>, IPermutable
    {
        #region Fields
        /// <summary>
        /// A struct holding a reference to the matrix; copies of the collection share the same
        /// matrix.
        /// </summary>
        private Matrix<T> matrix;
        #endregion

        #region Constructors
        /// <summary>
        /// Creates a new instance of the <see cref="RowCollection{T}" />
        /// structure.
        /// </summary>
        /// <param name="matrix">The matrix whose rows will be accessed through this
        /// instance.</param>
        internal RowCollection(Matrix<T> matrix)
        {
            this.matrix = matrix;
        }
        #endregion

        #region Public members

        #region Properties
        /// <summary>
        /// Gets the number of rows in the matrix.
        /// </summary>
        public int Count
        {
            get { return matrix.RowCount; }
        }
        #endregion

        #region Indexer
        /// <summary>
        /// Gets or sets the specified row of the matrix
        /// </summary>
        /// <param name="index">The index of the row to get or set</param>
        public Vector<T> this[int index]
        {
            get {
                if ((index < 0) || (index >= matrix.RowCount)) ThrowHelper.ThrowArgumentOutOfRange("index");
                // Returns the row as the matrix gives it; the return value of the getter is not
                // copied by this code.
                return matrix.GetRow(index);
            }
            set {
                if ((index < 0) || (index >= matrix.RowCount)) ThrowHelper.ThrowArgumentOutOfRange("index");
                ArgumentCheck.NotNull(value, "value");
                // The row of the matrix is overwritten with the values of the given vector; the
                // collection is never resized.
                value.CopyTo(matrix.GetRow(index));
            }
        }
        #endregion

        #region GetEnumerator
        /// <summary>
        /// Returns an enumerator that iterates through the row vectors of a matrix.
        /// </summary>
        public IEnumerator<Vector<T>> GetEnumerator()
        {
            // Enumerates with write intent, so the row vectors handed out may be used to change
            // the matrix.
            return matrix.GetRowEnumerator(Intent.Writable);
        }
        #endregion

        #region ICollection<Vector<T>> Members

        void ICollection<Vector<T>>.Add(Vector<T> item)
        {
            throw new NotSupportedException();
        }

        void ICollection<Vector<T>>.Clear()
        {
            throw new System.NotSupportedException();
        }

        bool ICollection<Vector<T>>.Contains(Vector<T> item)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Copies the elements of the <see cref="RowCollection{T}"/> to an array.
        /// </summary>
        /// <param name="array">The destination array.</param>
        /// <param name="arrayIndex">The index at which to place the first element
        /// copied.</param>
        public void CopyTo(Vector<T>[] array, int arrayIndex)
        {
            // The caller must supply room for RowCount entries from arrayIndex; the array indexer
            // raises any out-of-range error.
            for (int i = 0; i < matrix.RowCount; i++)
            {
                array[arrayIndex + i] = matrix.GetRow(i);
            }
        }

        /// <summary>
        /// Reported read-only because rows cannot be added or removed, although row contents can be
        /// written through the indexer.
        /// </summary>
        bool ICollection<Vector<T>>.IsReadOnly
        {
            get { return true; }
        }

        bool ICollection<Vector<T>>.Remove(Vector<T> item)
        {
            throw new NotSupportedException();
        }
        #endregion

        #region IEnumerable Members

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }


        #endregion
        #endregion

        #region Permutation methods

        /// <summary>
        /// Permutes the rows of the matrix.
        /// </summary>
        /// <param name="permutation">The permutation to apply to the rows.</param>
        public void Permute(Permutation permutation)
        {
            // Rows are permuted through the matrix; the returned matrix is discarded.
            Matrix<T> test = matrix.PermuteRows(permutation);
        }
        void IPermutable.Swap(int index1, int index2)
        {
            Matrix<T> test = matrix.SwapRows(index1, index2);
        }
        #endregion

        #region DebugView class
        private class DebugView
        {
            RowCollection<T> table;

            public DebugView(RowCollection<T> table)
            {
                this.table = table;
            }

            [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.RootHidden)]
            public Vector<T>[] Items
            {
                get
                {
                    // Gives the debugger an array of row vectors to show as the collection's
                    // items.
                    Vector<T>[] items = new Vector<T>[table.Count];
                    table.CopyTo(items, 0);
                    return items;
                }
            }
        }
        #endregion
    }
}
