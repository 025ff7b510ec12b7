namespace Extreme.Collections
{
    using System;
    using System.Collections.Generic;
    using Extreme.Mathematics.Generic;

    /// <summary>
    /// Holds the columns of a data frame. The methods that change the columns return the storage
    /// that holds the result, which may be this instance.
    /// </summary>
    internal abstract class ColumnStorage : IEnumerable<IVector>
    {
        /// <summary>Gets the number of columns.</summary>
        public abstract int Length { get; }

        /// <summary>Gets the column at the specified position.</summary>
        public abstract IVector this[int index] { get; }

        /// <summary>Adds a column at the end.</summary>
        public abstract ColumnStorage Add(IVector column);

        /// <summary>Puts a column in the place of the column at the specified position.</summary>
        public abstract ColumnStorage Insert(IVector column, int index);

        /// <summary>Removes the column at the specified position.</summary>
        public abstract ColumnStorage RemoveAt(int index);

        /// <summary>Returns a storage with its own list of the same columns.</summary>
        public abstract ColumnStorage Clone();

        /// <summary>
        /// Gets the element type that all columns share, or <see cref="object"/> when they differ
        /// (or there are none).
        /// </summary>
        public virtual Type ElementType
        {
            get
            {
                Type type = null;
                foreach (var column in this)
                {
                    if (type == null)
                        type = column.ElementType;
                    else if (type != column.ElementType)
                        return typeof(object);
                }
                return type ?? typeof(object);
            }
        }

        /// <summary>Returns the elements of one row, converted to <typeparamref name="T"/>.</summary>
        public virtual Vector<T> GetRowAs<T>(int index)
        {
            var result = Vector<T>.Create(Length);
            for (int j = 0; j < Length; j++)
                result.SetValue(ConvertValue<T>(this[j], index), j);
            return result;
        }

        /// <summary>Returns a new matrix whose columns are the columns converted to <typeparamref name="T"/>.</summary>
        public virtual Matrix<T> ToMatrix<T>()
        {
            int rowCount = Length == 0 ? 0 : this[0].Length;
            var matrix = Matrix<T>.Create(rowCount, Length);
            for (int j = 0; j < Length; j++)
                this[j].As<T>().CopyTo(matrix.GetColumn(j));
            return matrix;
        }

        private static T ConvertValue<T>(IVector column, int index)
        {
            if (column.IsMissing(index))
                return Extreme.Mathematics.ElementType<T>.MissingValue;
            var value = column.GetValue(index);
            if (value is T)
                return (T)value;
            return (T)Convert.ChangeType(value, typeof(T), System.Globalization.CultureInfo.InvariantCulture);
        }

        public abstract IEnumerator<IVector> GetEnumerator();

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    /// <summary>
    /// Column storage as a list of vectors of any element types. Changes are made in the list.
    /// </summary>
    internal sealed class ColumnListStorage : ColumnStorage, Impl
    {
        private readonly List<IVector> columns;

        public ColumnListStorage()
        {
            columns = new List<IVector>();
        }

        public ColumnListStorage(IEnumerable<IVector> columns)
        {
            this.columns = new List<IVector>(columns);
        }

        public override int Length
        {
            get { return columns.Count; }
        }

        public override IVector this[int index]
        {
            get { return columns[index]; }
        }

        public override ColumnStorage Add(IVector column)
        {
            columns.Add(column);
            return this;
        }

        public override ColumnStorage Insert(IVector column, int index)
        {
            columns[index] = column;
            return this;
        }

        public Impl SetColumn(IVector column, int index)
        {
            columns[index] = column;
            return this;
        }

        public override ColumnStorage RemoveAt(int index)
        {
            columns.RemoveAt(index);
            return this;
        }

        public override ColumnStorage Clone()
        {
            return new ColumnListStorage(columns);
        }

        public override IEnumerator<IVector> GetEnumerator()
        {
            return columns.GetEnumerator();
        }
    }
}
