using System;
using System.Collections;
using System.Collections.Generic;

namespace Extreme.Statistics
{
    /// <summary>
    /// A variable whose values are real numbers; a missing value is stored as NaN.
    /// </summary>
    [Serializable]
    public class NumericalVariable : Variable
    {
        private List<double> values;

        /// <summary>Initializes a variable with the given values.</summary>
        public NumericalVariable(double[] data) : this(null, data) { }

        /// <summary>Initializes a variable with the given name and values.</summary>
        public NumericalVariable(string name, double[] data) : this(name, data, false) { }

        /// <summary>
        /// Initializes a variable with the given name and values; the values are always copied,
        /// so <paramref name="reuseData"/> only tells that the caller hands over its array.
        /// </summary>
        public NumericalVariable(string name, double[] data, bool reuseData) : base(name)
        {
            if (data == null)
                throw new ArgumentNullException("data");
            values = new List<double>(data);
        }

        /// <summary>Initializes a variable with the values of a vector.</summary>
        public NumericalVariable(Extreme.Mathematics.Vector data) : this(null, data) { }

        /// <summary>Initializes a variable with the given name and the values of a vector.</summary>
        public NumericalVariable(string name, Extreme.Mathematics.Vector data)
            : this(name, data == null ? null : data.ToArray(), true) { }

        /// <summary>
        /// Initializes a variable with the name and values of a table column; a DBNull or null
        /// value is missing (NaN).
        /// </summary>
        public NumericalVariable(System.Data.DataColumn column)
            : this(column == null ? null : column.ColumnName, ColumnValues(column), true) { }

        private static double[] ColumnValues(System.Data.DataColumn column)
        {
            if (column == null)
                throw new ArgumentNullException("column");
            var rows = column.Table.Rows;
            double[] data = new double[rows.Count];
            for (int i = 0; i < data.Length; i++)
            {
                object value = rows[i][column];
                data[i] = value is DBNull || value == null ? double.NaN : Convert.ToDouble(value, System.Globalization.CultureInfo.InvariantCulture);
            }
            return data;
        }

        /// <summary>Initializes a view of another variable's values through a filter.</summary>
        private NumericalVariable(NumericalVariable source, Filter filter) : base(source.Name)
        {
            values = source.values;
            Filter = filter;
        }

        #region Variable members

        public override int CountMissing
        {
            get
            {
                int count = 0;
                for (int i = 0; i < Length; i++)
                    if (double.IsNaN(this[i])) count++;
                return count;
            }
        }

        public override int CountValid
        {
            get { return Length - CountMissing; }
        }

        public override int UnfilteredLength
        {
            get { return values.Count; }
        }

        public override Variable Clone()
        {
            NumericalVariable clone = new NumericalVariable(Name, ToArray(), true);
            clone.Description = Description;
            clone.FormatString = FormatString;
            return clone;
        }

        /// <summary>
        /// Returns a view of the values that the filter selects, in its order; the filter runs
        /// over the positions of this variable as it is filtered now.
        /// </summary>
        public override Variable CreateView(Filter filter)
        {
            if (filter == null)
                throw new ArgumentNullException("filter");
            if (filter.Length != Length)
                throw new ArgumentException(StringResources.GetString("filterSameLength"));
            int[] rows = new int[filter.FilteredLength];
            for (int i = 0; i < rows.Length; i++)
                rows[i] = Filter == null ? filter[i] : Filter[filter[i]];
            return new NumericalVariable(this, new Filter(UnfilteredLength, rows.Length, rows, true));
        }

        public override CategoricalVariable ToCategoricalVariable()
        {
            return new CategoricalVariable(Name, ToObjectArray());
        }

        /// <summary>Gets the value that stands for a missing value: NaN; it cannot be changed.</summary>
        public override object MissingValue
        {
            get { return double.NaN; }
            set { throw new NotSupportedException(); }
        }

        public override bool IsMissing(int index)
        {
            return double.IsNaN(this[index]);
        }

        public override void Clear()
        {
            values.Clear();
            ResetCalculations();
        }

        public override void Insert(int index, object value)
        {
            values.Insert(index, Convert.ToDouble(value));
            ResetCalculations();
        }

        public override void RemoveAt(int index)
        {
            values.RemoveAt(index);
            ResetCalculations();
        }

        public override object GetValueUnfiltered(int index)
        {
            return values[index];
        }

        public override void SetValueUnfiltered(object value, int index)
        {
            values[index] = value == null ? double.NaN : Convert.ToDouble(value);
            ResetCalculations();
        }

        public override IEnumerator GetEnumerator()
        {
            for (int i = 0; i < Length; i++)
                yield return this[i];
        }

        public override bool IsSortable
        {
            get { return true; }
        }

        /// <summary>Compares two unfiltered rows; a missing value sorts below every other.</summary>
        public override int Compare(int x, int y)
        {
            double a = values[x], b = values[y];
            if (double.IsNaN(a)) return double.IsNaN(b) ? 0 : -1;
            if (double.IsNaN(b)) return 1;
            return a.CompareTo(b);
        }

        #endregion

        #region Statistics

        /// <summary>Gets the mean of the values that are not missing.</summary>
        public double Mean
        {
            get
            {
                double[] data = GetValidValues();
                if (data.Length == 0)
                    return double.NaN;
                double sum = 0.0;
                foreach (double x in data)
                    sum += x;
                return sum / data.Length;
            }
        }

        /// <summary>Gets the sample variance (divided by n - 1) of the values that are not missing.</summary>
        public double Variance
        {
            get
            {
                double[] data = GetValidValues();
                if (data.Length == 0)
                    return double.NaN;
                if (data.Length == 1)
                    return double.PositiveInfinity;
                double mean = Mean, sum = 0.0;
                foreach (double x in data)
                    sum += (x - mean) * (x - mean);
                return sum / (data.Length - 1);
            }
        }

        /// <summary>Gets the sample standard deviation of the values that are not missing.</summary>
        public double StandardDeviation
        {
            get { return Math.Sqrt(Variance); }
        }

        /// <summary>Gets the median of the values that are not missing.</summary>
        public double Median
        {
            get
            {
                double[] data = GetValidValues();
                if (data.Length == 0)
                    return double.NaN;
                Array.Sort(data);
                int middle = data.Length / 2;
                return (data.Length & 1) == 0 ? (data[middle - 1] + data[middle]) / 2 : data[middle];
            }
        }

        /// <summary>
        /// Returns the mean of the values that are not missing, less <paramref name="percent"/>
        /// percent of them split between the two ends of the sorted values.
        /// </summary>
        public double GetTrimmedMean(double percent)
        {
            if (percent <= 0d)
                return Mean;
            if (percent >= 100d)
                return Median;
            double[] data = GetValidValues();
            int kept = (int)(data.Length * (1d - percent / 100d));
            if (kept == 0)
                return double.NaN;
            Array.Sort(data);
            int start = (data.Length - kept) / 2;
            double sum = 0d;
            for (int i = 0; i < kept; i++)
                sum += data[start + i];
            return sum / kept;
        }

        /// <summary>Gets the sum of the values that are not missing.</summary>
        /// <summary>
        /// The mean weighted by <paramref name="weights"/> (one weight for each value): the sum of
        /// w x over the sum of w, leaving out missing values.
        /// </summary>
        public double GetWeightedMean(Extreme.Mathematics.Vector weights)
        {
            if (ReferenceEquals(weights, null))
                throw new ArgumentNullException("weights");
            if (weights.Length != Length)
                throw new Extreme.Mathematics.DimensionMismatchException();
            double sum = 0.0, totalWeight = 0.0;
            for (int i = 0; i < Length; i++)
            {
                double x = this[i];
                if (double.IsNaN(x)) continue;
                sum += weights[i] * x;
                totalWeight += weights[i];
            }
            return sum / totalWeight;
        }

        /// <summary>The standard deviation divided by the mean.</summary>
        public double CoefficientOfVariation { get { return StandardDeviation / Mean; } }

        public double Sum { get { return Stats.Sum(GetValidValues()); } }

        /// <summary>Gets the sum of the squares of the values that are not missing.</summary>
        public double SumOfSquares { get { return Stats.SumOfSquares(GetValidValues()); } }

        /// <summary>Gets the smallest value that is not missing.</summary>
        public double Minimum { get { return Stats.Min(GetValidValues()); } }

        /// <summary>Gets the largest value that is not missing.</summary>
        public double Maximum { get { return Stats.Max(GetValidValues()); } }

        /// <summary>Gets the difference between the largest and the smallest value.</summary>
        public double Range { get { return Stats.Range(GetValidValues()); } }

        /// <summary>Gets the square root of the mean of the squares.</summary>
        public double RootMeanSquare { get { return Stats.RootMeanSquare(GetValidValues()); } }

        /// <summary>Gets the variance of the values as a population (divided by n).</summary>
        public double PopulationVariance { get { return Stats.PopulationVariance(GetValidValues()); } }

        /// <summary>Gets the standard deviation of the values as a population.</summary>
        public double PopulationStandardDeviation { get { return Stats.PopulationStandardDeviation(GetValidValues()); } }

        /// <summary>Gets the sample skewness.</summary>
        public double Skewness { get { return Stats.Skewness(GetValidValues()); } }

        /// <summary>Gets the sample (excess) kurtosis.</summary>
        public double Kurtosis { get { return Stats.Kurtosis(GetValidValues()); } }

        /// <summary>Gets the skewness of the values as a population.</summary>
        public double PopulationSkewness { get { return Stats.PopulationSkewness(GetValidValues()); } }

        /// <summary>Gets the (excess) kurtosis of the values as a population.</summary>
        public double PopulationKurtosis { get { return Stats.PopulationKurtosis(GetValidValues()); } }

        /// <summary>Returns the geometric mean of the values that are not missing.</summary>
        public double GetGeometricMean() { return Stats.GeometricMean(GetValidValues()); }

        /// <summary>Returns the harmonic mean of the values that are not missing.</summary>
        public double GetHarmonicMean() { return Stats.HarmonicMean(GetValidValues()); }

        /// <summary>Returns the distance between the first and the third quartile.</summary>
        public double GetInterQuartileRange() { return Stats.InterQuartileRange(GetValidValues()); }

        /// <summary>Returns the autocorrelation of the values at the given lag.</summary>
        public double GetAutocorrelation(int lag) { return Stats.Autocorrelation(GetValidValues(), lag); }

        /// <summary>Returns the covariance with another variable, over the positions where neither is missing.</summary>
        public double GetCovariance(NumericalVariable other)
        {
            double[] x, y;
            GetValidPairs(other, out x, out y);
            return Stats.Covariance(x, y);
        }

        /// <summary>Returns the correlation with another variable, over the positions where neither is missing.</summary>
        public double GetCorrelation(NumericalVariable other)
        {
            double[] x, y;
            GetValidPairs(other, out x, out y);
            return Stats.Correlation(x, y);
        }

        /// <summary>Returns the rank correlation with another variable, over the positions where neither is missing.</summary>
        public double GetRankCorrelation(NumericalVariable other)
        {
            double[] x, y;
            GetValidPairs(other, out x, out y);
            return Stats.RankCorrelation(x, y);
        }

        private void GetValidPairs(NumericalVariable other, out double[] x, out double[] y)
        {
            if (other == null)
                throw new ArgumentNullException("other");
            if (other.Length != Length)
                throw new Extreme.Mathematics.DimensionMismatchException(Extreme.Mathematics.DimensionType.Length, "this", Extreme.Mathematics.DimensionType.Length, "other");
            List<double> xs = new List<double>(Length), ys = new List<double>(Length);
            for (int i = 0; i < Length; i++)
            {
                if (double.IsNaN(this[i]) || double.IsNaN(other[i])) continue;
                xs.Add(this[i]);
                ys.Add(other[i]);
            }
            x = xs.ToArray();
            y = ys.ToArray();
        }

        /// <summary>
        /// Splits the values by the levels of <paramref name="groups"/>: element i holds, in
        /// order, the values whose group is level i of its scale.
        /// </summary>
        public NumericalVariable[] GroupBy(CategoricalVariable groups)
        {
            if (groups == null)
                throw new ArgumentNullException("groups");
            if (groups.Length != Length)
                throw new Extreme.Mathematics.DimensionMismatchException(Extreme.Mathematics.DimensionType.Length, "this", Extreme.Mathematics.DimensionType.Length, "groups");
            List<double>[] parts = new List<double>[groups.Scale.Count];
            for (int level = 0; level < parts.Length; level++)
                parts[level] = new List<double>();
            for (int i = 0; i < Length; i++)
            {
                int level = groups.GetLevelIndex(i);
                if (level >= 0)
                    parts[level].Add(this[i]);
            }
            NumericalVariable[] result = new NumericalVariable[parts.Length];
            for (int level = 0; level < parts.Length; level++)
                result[level] = new NumericalVariable(Convert.ToString(groups.Scale[level]), parts[level].ToArray(), true);
            return result;
        }

        /// <summary>Copies the values, in order, into <paramref name="array"/> from <paramref name="index"/> on.</summary>
        public void CopyTo(double[] array, int index)
        {
            if (array == null)
                throw new ArgumentNullException("array");
            if (index < 0 || index + Length > array.Length)
                throw new ArgumentOutOfRangeException("index");
            for (int i = 0; i < Length; i++)
                array[index + i] = this[i];
        }

        /// <summary>Copies the values, in order, into <paramref name="vector"/>.</summary>
        public void CopyTo(Extreme.Mathematics.Vector vector)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            if (vector.Length < Length)
                throw new ArgumentException("vector");
            for (int i = 0; i < Length; i++)
                vector[i] = this[i];
        }

        /// <summary>Returns the differences of the values at each position.</summary>
        public static NumericalVariable operator -(NumericalVariable variable1, NumericalVariable variable2)
        {
            if (variable1 == null)
                throw new ArgumentNullException("variable1");
            if (variable2 == null)
                throw new ArgumentNullException("variable2");
            if (variable1.Length != variable2.Length)
                throw new Extreme.Mathematics.DimensionMismatchException(Extreme.Mathematics.DimensionType.Length, "variable1", Extreme.Mathematics.DimensionType.Length, "variable2");
            double[] difference = new double[variable1.Length];
            for (int i = 0; i < difference.Length; i++)
                difference[i] = variable1[i] - variable2[i];
            return new NumericalVariable(null, difference, true);
        }

        private double[] GetValidValues()
        {
            List<double> valid = new List<double>(Length);
            for (int i = 0; i < Length; i++)
                if (!double.IsNaN(this[i]))
                    valid.Add(this[i]);
            return valid.ToArray();
        }

        #endregion

        /// <summary>Gets or sets the value at a position of the filtered, sorted variable.</summary>
        public double this[int index]
        {
            get { return values[Filter == null ? index : Filter[index]]; }
            set { SetValue(value, index); }
        }

        /// <summary>Returns the values in their filtered, sorted order.</summary>
        public new double[] ToArray()
        {
            double[] result = new double[Length];
            for (int i = 0; i < result.Length; i++)
                result[i] = this[i];
            return result;
        }

        /// <summary>Returns the values, in their filtered, sorted order, as a new vector.</summary>
        public Extreme.Mathematics.LinearAlgebra.DenseVector ToVector()
        {
            return Extreme.Mathematics.Vector.Create(ToArray(), true);
        }

        private object[] ToObjectArray()
        {
            object[] result = new object[Length];
            for (int i = 0; i < result.Length; i++)
                result[i] = this[i];
            return result;
        }
    }
}
