namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    #region Using directives

    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Diagnostics;

    #endregion

    /// <summary>
    /// Represents a matrix as a collection of its columns.
    /// </summary>
    /// <typeparam name="T">Type of the matrix elements.</typeparam>
    [DebuggerDisplay("ColumnCollection, count={Count}")]
    [DebuggerTypeProxy(typeof(ColumnCollection<>.Debug))]
    public struct ColumnCollection<T> : ICollection<Vector<T>>, IPermutable
    {
        /// <summary>
        /// A struct that only holds a reference, so every copy works on the same matrix. A default
        /// instance has no matrix and fails on any access.
        /// </summary>
        private Matrix<T> matrix;

        #region Internal constructor

        internal ColumnCollection(Matrix<T> matrix)
        {
            this.matrix = matrix;
        }

        #endregion

        #region Public properties

        /// <summary>
        /// Gets the number of columns of the matrix.
        /// </summary>
        public int Count
        {
            get { return matrix.ColumnCount; }
        }

        /// <summary>
        /// Gets a vector that traverses the specified column of the Matrix.
        /// </summary>
        /// <param name="index">The index of the column to get.</param>
        /// <value>The vector that holds the column.</value>
        /// <remarks>
        /// <para>The returned vector holds implicitly a reference to the matrix.
        /// </para>
        /// </remarks>
        public Vector<T> this[int index]
        {
            get
            {
                // Index must lie in [0, ColumnCount).
                ArgumentCheck.InRange(index, 0, matrix.ColumnCount, "index");
                return matrix.GetColumn(index);
            }
            set
            {
                ArgumentCheck.InRange(index, 0, matrix.ColumnCount, "index");
                ArgumentCheck.NotNull(value, "value");
                // Copies the values into the existing column; the matrix keeps its own storage.
                value.CopyTo(matrix.GetColumn(index));
            }
        }

        #endregion

        #region Public methods

        /// <summary>
        /// Copies the columns of the matrix to a new one-dimensional array. The new array is a collection
        /// of all the column vectors in order.
        /// </summary>
        /// <remarks>
        /// <para>Since the matrix columns are defined as objects in the matrix, the new array will contain
        /// references to matrix objects. Modifying any of the elements of the new array will also modify
	    /// elements in the column of the original matrix. Instead of cloning the columns, which will be 
        /// expensive computationally, you can simply clone the array matrix by calling its 
        /// <see cref="Matrix{T}.Clone()"/> method.</para>
        /// </remarks>
        public Vector<T>[] ToArray()
        {
            // Copied to a local because a lambda inside a struct cannot capture this.
            Matrix<T> source = matrix;
            return ArrayHelpers.Create<Vector<T>>(Count, i => source.GetColumn(i));
        }

        #endregion

        #region IEnumerable<Vector<T>> Members

        /// <summary>
        /// Gets an enumerator for the columns.
        /// </summary>
        public IEnumerator<Vector<T>> GetEnumerator()
        {
            // Columns come from the matrix with writable intent, so changes made through them
            // reach the matrix.
            return matrix.GetColumnEnumerator(Intent.Writable);
        }

        #endregion

        #region ICollection<Vector<T>> Members

        /// <summary>
        /// The column count is fixed by the matrix, so Add, Clear and Remove all throw.
        /// </summary>
        void ICollection<Vector<T>>.Add(Vector<T> item)
        {
            throw new NotSupportedException();
        }

        void ICollection<Vector<T>>.Clear()
        {
            throw new NotSupportedException();
        }

        bool ICollection<Vector<T>>.Contains(Vector<T> item)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Copies the columns of the matrix to an existing one-dimensional array, starting at the 
        /// specified array index. The array must be able to hold all the column vectors.
        /// </summary>
        /// <param name="array">The array that is the destination of the elements copied from the Matrix.</param>
        /// <param name="arrayIndex">The zero-based index in array at which copying begins.</param>
        /// <remarks>
        /// <para>Since the matrix columns are defined as objects in the matrix, the new array will contain
        /// references to matrix objects. Modifying any of the elements of the new array will also modify
        /// elements in the column of the original matrix. Instead of cloning the columns, which will be 
        /// expensive computationally, you can simply clone the array matrix by calling its 
        /// <see cref="Matrix{T}.Clone()"/> method.</para>
        ///	</remarks>
        public void CopyTo(Vector<T>[] array, int arrayIndex)
        {
            // The array must have room for ColumnCount entries starting at arrayIndex; otherwise
            // the array indexer throws.
            for (int i = 0; i < matrix.ColumnCount; i++)
                array[arrayIndex + i] = matrix.GetColumn(i);
        }

        bool ICollection<Vector<T>>.IsReadOnly
        {
            // Reported as read-only because the collection cannot grow or shrink, even though the
            // indexer setter writes into columns.
            get { return true; }
        }

        bool ICollection<Vector<T>>.Remove(Vector<T> item)
        {
            throw new NotSupportedException();
        }

        #endregion

        #region IEnumerable Members

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        #endregion

        #region IPermutable Members

        /// <summary>
        /// Permutes all elements according to the specified <see cref="Permutation"/>.
        /// </summary>
        /// <param name="permutation">The permutation to apply.</param>
        public void Permute(Permutation permutation)
        {
            // Reorders the columns of the underlying matrix; the returned reference is not needed.
            Matrix<T> tmp = matrix.PermuteColumns(permutation);
        }

        void IPermutable.Swap(int i, int j)
        {
            Matrix<T> tmp = matrix.SwapColumns(i, j);
        }

        #endregion

        #region Debugging

        /// <summary>
        /// Debugger proxy that lists the columns as a flat array.
        /// </summary>
        private class Debug
        {
            private ColumnCollection<T> collection;

            public Debug(ColumnCollection<T> collection)
            {
                this.collection = collection;
            }

            [DebuggerBrowsable(DebuggerBrowsableState.RootHidden)]
            public Vector<T>[] AllEntries
            {
                get
                {
                    Vector<T>[] entries = new Vector<T>[collection.Count];
                    collection.CopyTo(entries, 0);
                    return entries;
                }
            }
        }

        #endregion
    }
}
