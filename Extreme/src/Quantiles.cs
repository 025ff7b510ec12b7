/*
 * Computes sample quantiles of double, int and DateTime data, and gives a generic linear operator
 * its shared dimension checks, multiplication, solving and label handling. Each public quantile
 * overload handles empty and single-element input, then sorts a copy and calls an internal routine
 * that finds a 1-based position in the sorted data and interpolates linearly between the two
 * neighbours. The array-of-probabilities overloads sort once and reuse the sorted copy for every
 * probability. In the operator class, the public multiply and solve entry points call abstract or
 * virtual core methods that subclasses implement. Vector multiplication then attaches the
 * operator's row or column index to results that carry no labels.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Extreme.Mathematics;

namespace Extreme
{
    internal static class Quantiles
    {
        /// <summary>
        /// Plotting-position parameters shared by every overload. The fractional 1-based position
        /// is p*n + alphap + p*(1 - alphap - betap), which is (n + 1 - alphap - betap)*p + alphap.
        /// </summary>
        private static double alphap = 0.4;
        private static double betap = 0.4;
        
        /// <summary>
        /// Requires ascending data with at least one element, because probability 0 reads
        /// sortedData[0]. Worked example with n = 4 and p = 0.5: offset = 0.4 + 0.5*0.2 = 0.5, the
        /// position is 2.5, index = 2 and fraction = 0.5. The result is the mean of sortedData[1]
        /// and sortedData[2]. With n = 5 and p = 0.5 the position is exactly 3, so the result is
        /// sortedData[2], the middle value.
        /// </summary>
        internal static double Quantile(double[] sortedData, double probability)
        {
            if (probability == 0) {
                return sortedData[0];
            }
            if (probability == 1) {
                return sortedData[sortedData.Length - 1];
            } else {
                var count = sortedData.Length;
                var offset = alphap + probability * (1 - alphap - betap);
                var index = (int)Math.Floor(probability * count + offset);
                // Positions below 1 or at or past n have no neighbour on one side, so they clamp
                // to the first or last element. This also clamps probabilities outside 0 to 1
                // instead of throwing.
                if (index < 1) {
                    return sortedData[0];
                }
                if (index >= count) {
                    return sortedData[count - 1];
                }
                var fraction = probability * count + offset - index;
                // index is 1-based, so the lower neighbour is at index - 1 and the upper one at
                // index. Both are in range because 1 <= index < count.
                return (1 - fraction) * sortedData[index - 1] + fraction * sortedData[index];
            }
        }

        /// <summary>
        /// Sorts a copy made by ToArray, so the caller's list keeps its order. An empty list gives
        /// NaN. A single element is returned for any probability without looking at it.
        /// </summary>
        public static double Quantile(this IList<double> data, double probability)
        {
            if (data.Count == 0) {
                return double.NaN;
            }

            if (data.Count == 1) {
                return data[0];
            }
            var sorted = data.ToArray();
            Array.Sort(sorted);
            return Quantile(sorted, probability);
        }

        /// <summary>
        /// Sorting happens once here, not once per probability. The empty and single-element cases
        /// still return one entry per requested probability.
        /// </summary>
        public static double[] Quantile(this IList<double> data, double[] probabilities)
        {
            if (data.Count == 0) {
                // DoubleMissingValue is called once per slot with that slot's position and fills
                // every entry with NaN.
                return ArrayHelpers.Create<double>(probabilities.Length, DoubleMissingValue);
            }

            if (data.Count == 1) {
                return ArrayHelpers.Create<double>(probabilities.Length, i => data[0]);
            }
            var sorted = data.ToArray();
            Array.Sort(sorted);
            return ArrayHelpers.Map<double, double>(probabilities, p => Quantile(sorted, p));
        }

        /// <summary>
        /// Same algorithm as the double version. The interpolation is done in double arithmetic, so
        /// the result can fall between two integers. For example, 2 and 3 with fraction 0.5 give
        /// 2.5.
        /// </summary>
        internal static double Quantile(int[] sortedData, double probability)
        {
            if (probability == 0) {
                return sortedData[0];
            }
            if (probability == 1) {
                return sortedData[sortedData.Length - 1];
            } else {
                var count = sortedData.Length;
                var offset = alphap + probability * (1 - alphap - betap);
                var index = (int)Math.Floor(probability * count + offset);
                if (index < 1) {
                    return sortedData[0];
                }
                if (index >= count) {
                    return sortedData[count - 1];
                }
                var fraction = probability * count + offset - index;
                return (1 - fraction) * sortedData[index - 1] + fraction * sortedData[index];
            }
        }

        /// <summary>
        /// The result is a double even for integer input, and an empty list gives NaN rather than
        /// an int value.
        /// </summary>
        public static double Quantile(this IList<int> data, double probability)
        {
            if (data.Count == 0) {
                return double.NaN;
            }

            if (data.Count == 1) {
                return data[0];
            }
            var sorted = data.ToArray();
            Array.Sort(sorted);
            return Quantile(sorted, probability);
        }

        /// <summary>
        /// The return type is double[], which is why the missing-value filler for int data yields
        /// double.NaN.
        /// </summary>
        public static double[] Quantile(this IList<int> data, double[] probabilities)
        {
            if (data.Count == 0) {
                return ArrayHelpers.Create<double>(probabilities.Length, IntMissingValue);
            }

            if (data.Count == 1) {
                return ArrayHelpers.Create<double>(probabilities.Length, i => data[0]);
            }
            var sorted = data.ToArray();
            Array.Sort(sorted);
            return ArrayHelpers.Map<double, double>(probabilities, p => Quantile(sorted, p));
        }
        
        /// <summary>
        /// Interpolates on Ticks, the count of 100-nanosecond intervals. The cast to long truncates
        /// the fractional tick before a DateTime is built again.
        /// </summary>
        internal static DateTime Quantile(DateTime[] sortedData, double probability)
        {
            if (probability == 0) {
                return sortedData[0];
            }
            if (probability == 1) {
                return sortedData[sortedData.Length - 1];
            } else {
                var count = sortedData.Length;
                var offset = alphap + probability * (1 - alphap - betap);
                var index = (int)Math.Floor(probability * count + offset);
                if (index < 1) {
                    return sortedData[0];
                }
                if (index >= count) {
                    return sortedData[count - 1];
                }
                var fraction = probability * count + offset - index;
                return new DateTime((long)((1 - fraction) * sortedData[index - 1].Ticks + fraction * sortedData[index].Ticks));
            }
        }

        /// <summary>
        /// An empty list returns the missing value registered for DateTime in ElementType, because
        /// DateTime has no NaN.
        /// </summary>
        public static DateTime Quantile(this IList<DateTime> data, double probability)
        {
            if (data.Count == 0) {
                return ElementType<DateTime>.MissingValue;
            }

            if (data.Count == 1) {
                return data[0];
            }
            var sorted = data.ToArray();
            Array.Sort(sorted);
            return Quantile(sorted, probability);
        }

        public static DateTime[] Quantile(this IList<DateTime> data, double[] probabilities)
        {
            if (data.Count == 0) {
                return ArrayHelpers.Create<DateTime>(probabilities.Length, DateTimeMissingValue);
            }

            if (data.Count == 1) {
                return ArrayHelpers.Create<DateTime>(probabilities.Length, i => data[0]);
            }
            var sorted = data.ToArray();
            Array.Sort(sorted);
            return ArrayHelpers.Map<double, DateTime>(probabilities, p => Quantile(sorted, p));
        }
        /// <summary>
        /// These fillers match the per-position delegate used by ArrayHelpers.Create, and each
        /// ignores its position argument.
        /// </summary>
        private static double DoubleMissingValue(int index) => double.NaN;
        private static double IntMissingValue(int index) => double.NaN;
        private static DateTime DateTimeMissingValue(int index) => ElementType<DateTime>.MissingValue;
    }
}

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    [Serializable()]
    public abstract partial class LinearOperator<T> : HasDimensions
    {
        /// <summary>
        /// Stored dimensions are checked to be non-negative only by the constructor. The internal
        /// setters of RowCount and ColumnCount assign without any check.
        /// </summary>
        private int rowCount;
        private int columnCount;

        /// <summary>
        /// The call in AddProductToVector shows the mapping: leftFactor scales the vector given as
        /// left, productFactor scales the product with rightFactor, and everything is written into
        /// result.
        /// </summary>
        protected internal abstract Vector<T> MultiplyAndAddAsLeftFactorCore(T leftFactor, Vector<T> left, T productFactor, TransposeOperation transpose, Vector<T> rightFactor, Vector<T> result);

        protected abstract Vector<T> MultiplyAsLeftCore(TransposeOperation transpose, Vector<T> right, Vector<T> result);

        public abstract Vector<T> SolveInto(TransposeOperation operation, Vector<T> rightHandSide, Vector<T> result);

        public abstract int Rank(T tolerance);

        /// <summary>
        /// Holds the row and column labels. It starts as OperatorLabels&lt;T&gt;.None, so both
        /// indexes read from it are null until something sets them.
        /// </summary>
        internal OperatorLabels<T> metaData = OperatorLabels<T>.None;

        protected LinearOperator(int rowCount, int columnCount)
        {
            if (rowCount < 0) {
                throw new ArgumentOutOfRangeException("rowCount");
            }
            if (columnCount < 0) {
                throw new ArgumentOutOfRangeException("columnCount");
            }
            this.rowCount = rowCount;
            this.columnCount = columnCount;
        }

        protected LinearOperator(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            var l = License.EnsureLicensed();
        }

        /// <summary>
        /// Arithmetic for T is looked up once per closed generic type through the registry under
        /// the key "Arithmetic". The cast throws at type initialization if the registered object
        /// does not implement IRingOperations&lt;T&gt;.
        /// </summary>
        internal static IRingOperations<T> O = (IRingOperations<T>)TypeAssociationRegistry.GetInstance(typeof(T), "Arithmetic");

        internal static void CheckNotNull(object value, string name)
        {
            if (value == null) {
                throw new ArgumentNullException(name);
            }
        }

        internal void CheckSquare()
        {
            if (!(RowCount == ColumnCount)) {
                throw new MatrixNotSquareException();
            }
        }

        internal void CheckRowIndex(int index)
        {
            CheckRowIndex(index, "row");
        }

        internal void CheckRowIndex(int index, string name)
        {
            if (!(index >= 0 && index < RowCount)) {
                throw new ArgumentOutOfRangeException(name);
            }
        }

        internal void CheckColumnIndex(int index)
        {
            CheckColumnIndex(index, "column");
        }

        internal void CheckColumnIndex(int index, string name)
        {
            if (!(index >= 0 && index < ColumnCount)) {
                throw new ArgumentOutOfRangeException(name);
            }
        }

        /// <summary>
        /// Compares the private fields of an operator with a possibly different element type A.
        /// Rows are checked before columns, so a mismatch in both reports the row mismatch.
        /// </summary>
        internal void CheckSameDimensions<A>(LinearOperator<A> other, string name)
        {
            if (rowCount != other.rowCount) {
                throw new DimensionMismatchException(DimensionType.Row, name, DimensionType.Row);
            }
            if (columnCount != other.columnCount) {
                throw new DimensionMismatchException(DimensionType.Column, name, DimensionType.Column);
            }
        }

        internal void CheckSameDimensions<A>(string name, LinearOperator<A> other, string otherName)
        {
            if (rowCount != other.rowCount) {
                throw new DimensionMismatchException(DimensionType.Row, name, DimensionType.Row, otherName);
            }
            if (columnCount != other.columnCount) {
                throw new DimensionMismatchException(DimensionType.Column, name, DimensionType.Column, otherName);
            }
        }

        internal void CheckSameRowCount<A>(LinearOperator<A> other, string name)
        {
            if (rowCount != other.rowCount) {
                throw new DimensionMismatchException(DimensionType.Row, name, DimensionType.Row);
            }
        }

        internal void CheckSameColumnCount<A>(LinearOperator<A> other, string name)
        {
            if (columnCount != other.columnCount) {
                throw new DimensionMismatchException(DimensionType.Column, name, DimensionType.Column);
            }
        }

        public int RowCount {
            get { return rowCount; }
            internal set { rowCount = value; }
        }

        public int ColumnCount {
            get { return columnCount; }
            internal set { columnCount = value; }
        }

        /// <summary>
        /// Goes through MultiplyInto rather than calling the core method directly, so the product
        /// vector also receives the operator's index labels.
        /// </summary>
        public static Vector<T> operator *(
            LinearOperator<T> transformation,
            Vector<T> vector)
        {
            return MultiplyInto(transformation, vector, null);
        }

        public static Matrix<T> operator *(
            LinearOperator<T> transformation,
            Matrix<T> matrix)
        {
            return transformation.Multiply(matrix);
        }

        /// <summary>
        /// Computes op(this) * right one column at a time by reusing the vector MultiplyInto. The
        /// result has RowCount rows, or ColumnCount rows when transposed, and as many columns as
        /// right. The transpose flag is masked first so that only transpose-related bits are
        /// tested.
        /// </summary>
        protected virtual Matrix<T> MultiplyAsLeftCore(
            TransposeOperation transpose, Matrix<T> right, Matrix<T> result)
        {
            transpose &= Operations<T>.TransposeMask;

            if (result == null) {
                result = Matrix<T>.Create(
                    (transpose & TransposeOperation.Transpose) == 0 ? RowCount : ColumnCount, right.ColumnCount);
            } else {
                if ((transpose & TransposeOperation.Transpose) == 0) {
                    CheckSameRowCount<T>(result, "result");
                    if (right.ColumnCount != result.ColumnCount) {
                        throw new DimensionMismatchException(
                            DimensionType.Column, "result", DimensionType.Column, "right");
                    }
                } else {
                    if (ColumnCount != result.RowCount) {
                        throw new DimensionMismatchException(
                            DimensionType.Row, "result", DimensionType.Column);
                    }
                    if (right.ColumnCount != result.ColumnCount) {
                        throw new DimensionMismatchException(
                            DimensionType.Column, "result", DimensionType.Column);
                    }
                }
            }

            var i = 0;
            // When result is the same object as right, each column is copied into a scratch vector
            // before the product is written back into that column. Multiplying straight from the
            // column would overwrite inputs that later output entries still need.
            if (object.ReferenceEquals(right, result)) {
                var vector = Vector<T>.Create(right.RowCount);
                foreach (var column in right.Columns) {
                    column.CopyTo(vector);
                    MultiplyInto(this, transpose, vector, column);
                }
            } else {
                // The counter i pairs the k-th column of right with the k-th column of result, and
                // is used only in this branch.
                foreach (var column in right.Columns) {
                    MultiplyInto(this, transpose, column, result.GetColumn(i++));
                }
            }

            return result;
        }

        [Obsolete("Use MultiplyAndAddInPlaceAsLeftFactorWith, ScaledMultiplyAsLeftWith, or one of their simpler variants instead.")]
        public DenseVector<T> AddProductToVector(
            T alpha, Vector<T> vector,
            TransposeOperation trans, T beta, DenseVector<T> resultVector)
        {
            // beta scales the current contents of resultVector, alpha scales the product of
            // op(this) with vector, and the sum overwrites resultVector. The cast requires the
            // core to return a DenseVector.
            return (DenseVector<T>)MultiplyAndAddAsLeftFactorCore(
                beta, resultVector, alpha, trans, vector, resultVector);
        }

        public static Vector<T> MultiplyInto(
            LinearOperator<T> left, TransposeOperation transpose, Vector<T> right, Vector<T> result)
        {
            // A null result lets the core allocate the output. The returned vector is used
            // afterwards instead of the argument.
            result = left.MultiplyAsLeftCore(transpose, right, result);

            // Labels are added only when the result has none and the operator is a Matrix. A
            // transposed product lives in the matrix's column space, so it takes ColumnIndex,
            // otherwise RowIndex.
            if (result.Index == null) {
                var matrix = left as Matrix<T>;
                if (matrix != null) {
                    result.Index = (transpose.IsTransposed() ?
                        matrix.ColumnIndex : matrix.RowIndex);
                }
            }

            return result;
        }

        public static Vector<T> MultiplyInto(
            LinearOperator<T> left, Vector<T> right, Vector<T> result)
        {
            return MultiplyInto(left, TransposeOperation.None, right, result);
        }

        /// <summary>
        /// Unlike the vector overloads, the matrix MultiplyInto attaches no index labels to its
        /// result.
        /// </summary>
        public static Matrix<T> MultiplyInto(
            LinearOperator<T> left, TransposeOperation transpose, Matrix<T> right, Matrix<T> result)
        {
            return left.MultiplyAsLeftCore(transpose, right, result);
        }

        public static Matrix<T> MultiplyInto(
            LinearOperator<T> left, Matrix<T> right, Matrix<T> result)
        {
            return left.MultiplyAsLeftCore(TransposeOperation.None, right, result);
        }

        [Obsolete("Use the static Multiply method instead.")]
        public Vector<T> Multiply(
            TransposeOperation operation, Vector<T> vector)
        {
            return MultiplyAsLeftCore(operation, vector, null);
        }

        [Obsolete("Use the static Multiply method instead.")]
        public Matrix<T> Multiply(
            TransposeOperation operation, Matrix<T> matrix)
        {
            return MultiplyAsLeftCore(operation, matrix, null);
        }

        public Vector<T> Multiply(Vector<T> vector)
        {
            return MultiplyInto(this, TransposeOperation.None, vector, null);
        }

        /// <summary>
        /// Passes ConjugateTranspose, whereas the SolveTranspose overloads below pass Transpose.
        /// </summary>
        public Vector<T> MultiplyTranspose(Vector<T> vector)
        {
            return MultiplyInto(this, TransposeOperation.ConjugateTranspose, vector, null);
        }

        public Matrix<T> Multiply(Matrix<T> matrix)
        {
            return MultiplyAsLeftCore(TransposeOperation.None, matrix, null);
        }

        public Matrix<T> MultiplyTranspose(Matrix<T> matrix)
        {
            return MultiplyAsLeftCore(TransposeOperation.ConjugateTranspose, matrix, null);
        }

        /// <summary>
        /// Solves op(this) * X = rightHandSide one column at a time through the abstract vector
        /// SolveInto. The right-hand side must have as many rows as the operator, or as many as its
        /// columns when transposed. A supplied result must match the right-hand side's dimensions
        /// exactly.
        /// </summary>
        public virtual Matrix<T> SolveInto(
            TransposeOperation operation, Matrix<T> rightHandSide, Matrix<T> result)
        {
            CheckNotNull(rightHandSide, "rightHandSide");
            if (operation.IsTransposed()) {
                CheckSameColumnCount(rightHandSide, "rightHandSide");
            } else {
                CheckSameRowCount(rightHandSide, "rightHandSide");
            }
            if (result == null) {
                result = Matrix<T>.Create(rightHandSide.RowCount, rightHandSide.ColumnCount);
            } else {
                rightHandSide.CheckSameDimensions("rightHandSide", result, "result");
            }

            if (!object.ReferenceEquals(result, rightHandSide)) {
                var j = 0;
                foreach (var c1 in rightHandSide.Columns) {
                    SolveInto(operation, c1, result.Columns[j++]);
                }
            } else {
                // When result is the right-hand side itself, each column is solved in place,
                // replacing the right-hand side with the solution.
                foreach (var c2 in rightHandSide.Columns) {
                    SolveInto(operation, c2, c2);
                }
            }

            // The solution's labels are built from the right-hand side's metadata and handed to
            // FinishResult along with the result matrix.
            var rightMetaData = rightHandSide.metaData;
            if (rightMetaData.get_ColumnIndex() == null) {
                var asMatrix = this as Matrix<T>;
                if (asMatrix != null) {
                    rightMetaData = rightMetaData.WithRowIndex(operation.IsTransposed() ?
                        asMatrix.ColumnIndex : asMatrix.RowIndex);
                }
            }
            return result.FinishResult(rightMetaData);
        }

        public Vector<T> Solve(Vector<T> rightHandSide)
        {
            return SolveInto(TransposeOperation.None, rightHandSide, null);
        }

        public Vector<T> Solve(DenseVector<T> rightHandSide, bool overwrite)
        {
            // With overwrite set, the right-hand side is passed as the result, so its storage is
            // reused for the solution. Otherwise new storage is allocated.
            return this.SolveInto(TransposeOperation.None, rightHandSide, overwrite ? rightHandSide : null);
        }

        public Matrix<T> Solve(Matrix<T> rightHandSide)
        {
            return SolveInto(TransposeOperation.None, rightHandSide, null);
        }

        public Matrix<T> Solve(DenseMatrix<T> rightHandSide, bool overwrite)
        {
            return this.SolveInto(TransposeOperation.None, rightHandSide, overwrite ? rightHandSide : null);
        }

        public Vector<T> SolveTranspose(Vector<T> rightHandSide)
        {
            return SolveInto(TransposeOperation.Transpose, rightHandSide, null);
        }

        public Vector<T> SolveTranspose(DenseVector<T> rightHandSide, bool overwrite)
        {
            return this.SolveInto(TransposeOperation.Transpose, rightHandSide, overwrite ? rightHandSide : null);
        }

        public Matrix<T> SolveTranspose(Matrix<T> rightHandSide)
        {
            return SolveInto(TransposeOperation.Transpose, rightHandSide, null);
        }

        public Matrix<T> SolveTranspose(DenseMatrix<T> rightHandSide, bool overwrite)
        {
            return this.SolveInto(TransposeOperation.Transpose, rightHandSide, overwrite ? rightHandSide : null);
        }

        public virtual T GetDeterminant()
        {
            throw new NotSupportedException();
        }

        public Matrix<T> GetInverse()
        {
            return GetInverse(false);
        }

        /// <summary>
        /// Solves against a sparse identity of size RowCount, so column k of the result is the
        /// solution for the k-th unit vector. The size check in SolveInto therefore compares the
        /// identity with the operator's row count.
        /// </summary>
        public virtual Matrix<T> GetInverse(bool overwrite)
        {
            var identity = SparseCompressedColumnMatrix<T>.CreateIdentity(RowCount);
            return Solve(identity);
        }

        public virtual T EstimateConditionNumber()
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Compares the rank against the largest rank possible for the shape. A 3-by-5 operator is
        /// therefore singular whenever its rank is below 3.
        /// </summary>
        public virtual bool IsSingular()
        {
            return Rank() < Math.Min(RowCount, ColumnCount);
        }

        public int Rank()
        {
            // Passes -1 converted to T as the tolerance. What that value selects is up to the
            // subclass's Rank(T).
            return Rank(Operations<T>.FromInt32(-1));
        }

        public virtual void GetObjectData(
            System.Runtime.Serialization.SerializationInfo info,
            System.Runtime.Serialization.StreamingContext context)
        {
        }

        public Type ElementType
        {
            get { return typeof(T); }
        }

        public Extreme.Collections.IIndex RowIndex
        {
            // Read-only view of the labels: each getter returns what the shared metadata object
            // currently holds.
            get { return metaData.get_RowIndex(); }
            // The labels are held in one metadata object; setting either index replaces it through
            // WithRowIndex or WithColumnIndex rather than changing it in place.
            set { metaData = metaData.WithRowIndex(value); }
        }

        public Extreme.Collections.IIndex ColumnIndex
        {
            get { return metaData.get_ColumnIndex(); }
            set { metaData = metaData.WithColumnIndex(value); }
        }
    }
}
