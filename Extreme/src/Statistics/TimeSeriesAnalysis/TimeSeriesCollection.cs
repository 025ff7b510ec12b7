namespace Extreme.Statistics.TimeSeriesAnalysis {
    using System;
    using System.Collections.Generic;
    using System.Data;

    /// <summary>
    /// Represents a collection of time series variables.
    /// </summary>
    /// <remarks>
    /// <para>A <see cref="TimeSeriesCollection"/> instance is a special <see cref="VariableCollection"/>.
    /// It assumes that all time series within the collection start and end at the same
    /// time. You may access variables in a <see cref="TimeSeriesCollection"/> by index or
    /// by name. Several functions may be used to manipulate the time series: <see cref="TransformFrequency(DateTimeUnit)"/>
    /// and <see cref="CreateSubset(DateTime, DateTime)"/>.</para>
    /// <para>An alternative to holding the actual date/time values in time series collections
    /// is keeping track of these in separate <see cref="DateTimeVariable"/> instances.
    /// A <see cref="TimeSeriesCollection"/> treats variables of this type as special, and tries
    /// to automatically assign appropriate instances of this type to its
    /// <see cref="StartOfPeriodVariable"/> and <see cref="EndOfPeriodVariable"/> properties.
    /// Subsequently, those properties may be changed when needed.</para>
    /// </remarks>
    ///
    public class TimeSeriesCollection : VariableCollection {

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="TimeSeriesCollection"/> class.
        /// </summary>
        public TimeSeriesCollection() {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TimeSeriesCollection"/> class with a
        /// specific <see cref="DataTable"/> and a specific culture.
        /// </summary>
        /// <param name="dataTable">The data table.</param>
        /// <param name="provider">An <see cref="IFormatProvider"/> to be used when parsing floating point values.</param>
        public TimeSeriesCollection(System.Data.DataTable dataTable, IFormatProvider provider)
            : base(dataTable, provider) {
            // Runs after the base constructor has filled the collection, so the date/time
            // variables it picks up already exist and can be sorted.
            Initialize();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TimeSeriesCollection"/> class with a
        /// specific <see cref="DataTable"/> and the current culture.
        /// </summary>
        /// <param name="dataTable">The data table.</param>
        public TimeSeriesCollection(System.Data.DataTable dataTable)
            : this(dataTable, System.Globalization.CultureInfo.CurrentCulture) {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TimeSeriesCollection"/> class a with
        /// a specific <see cref="IDataReader"/> and a specific culture.
        /// </summary>
        /// <param name="reader">The data reader.</param>
        /// <param name="provider">An <see cref="IFormatProvider"/> to be used when parsing floating point values.</param>
        public TimeSeriesCollection(System.Data.IDataReader reader, IFormatProvider provider)
            : base(reader, provider) {
            Initialize();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TimeSeriesCollection"/> class with a
        /// specific <see cref="IDataReader"/> and the current culture.
        /// </summary>
        /// <param name="reader">The data reader.</param>
        public TimeSeriesCollection(System.Data.IDataReader reader)
            : this(reader, System.Globalization.CultureInfo.CurrentCulture) {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TimeSeriesCollection"/> class
        /// using <see cref="DateTimeVariable"/> instances for the
        /// <paramref name="startOfPeriodVariable"/> and <paramref name="endOfPeriodVariable"/>.
        /// </summary>
        /// <param name="startOfPeriodVariable">The start of period variable.</param>
        /// <param name="endOfPeriodVariable">The end of period variable.</param>
        public TimeSeriesCollection(DateTimeVariable startOfPeriodVariable, DateTimeVariable endOfPeriodVariable) {
            // A null end-of-period variable is allowed and falls back to the start variable, which
            // marks the series as instantaneous.
            if (object.ReferenceEquals(startOfPeriodVariable, null)) throw new ArgumentNullException("startOfPeriodVariable");
            this.startOfPeriodVariable = startOfPeriodVariable;
            if (!object.ReferenceEquals(endOfPeriodVariable, null)) {
                this.endOfPeriodVariable = endOfPeriodVariable;
            }
            else {
                this.endOfPeriodVariable = startOfPeriodVariable;
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TimeSeriesCollection"/> class based on a date/time variable
        /// containing the start of period time values, guessing the end of period values using the specified
        /// <see cref="DateTimeUnit"/> value.
        /// </summary>
        /// <param name="startOfPeriodVariable">The start of period variable.</param>
        /// <param name="unit">A <see cref="DateTimeUnit"/> value.</param>
        public TimeSeriesCollection(DateTimeVariable startOfPeriodVariable, DateTimeUnit unit) {
            if (object.ReferenceEquals(startOfPeriodVariable, null)) throw new ArgumentNullException("startOfPeriodVariable");
            this.startOfPeriodVariable = startOfPeriodVariable;

            // Sized from the start variable, so every derived end value pairs with the start value
            // in the same row.
            DateTime[] endOfPeriodValues = new DateTime[startOfPeriodVariable.Length];
            for (int i = 0; i < StartOfPeriodVariable.Length; i++) {
                switch (unit) {
                    case DateTimeUnit.None:
                        // With no unit the end values are the start values themselves, so the same
                        // variable is shared and the computed array stays unused.
                        endOfPeriodVariable = StartOfPeriodVariable;
                        break;
                    case DateTimeUnit.Second:
                        endOfPeriodValues[i] = StartOfPeriodVariable[i].AddSeconds(1.0);
                        break;
                    case DateTimeUnit.Minute:
                        endOfPeriodValues[i] = StartOfPeriodVariable[i].AddMinutes(1.0);
                        break;
                    case DateTimeUnit.Hour:
                        endOfPeriodValues[i] = StartOfPeriodVariable[i].AddHours(1.0);
                        break;
                    case DateTimeUnit.Day:
                        endOfPeriodValues[i] = StartOfPeriodVariable[i].AddDays(1.0);
                        break;
                    case DateTimeUnit.Week:
                        endOfPeriodValues[i] = StartOfPeriodVariable[i].AddDays(7.0);
                        break;
                    case DateTimeUnit.Month:
                        // AddMonths clamps to the last valid day, so a start of 31 January gives
                        // an end of 28 or 29 February.
                        endOfPeriodValues[i] = StartOfPeriodVariable[i].AddMonths(1);
                        break;
                    case DateTimeUnit.Quarter:
                        endOfPeriodValues[i] = StartOfPeriodVariable[i].AddMonths(3);
                        break;
                    case DateTimeUnit.Semester:
                        endOfPeriodValues[i] = StartOfPeriodVariable[i].AddMonths(6);
                        break;
                    case DateTimeUnit.Year:
                        endOfPeriodValues[i] = StartOfPeriodVariable[i].AddYears(1);
                        break;
                    default:
                        // Throws only when the start variable has at least one row; with zero rows
                        // the loop never runs and an unknown unit goes unnoticed.
                        throw new System.ArgumentOutOfRangeException("unit");
                }
            }
            // Set here only when the None case has not already shared the start variable.
            if (object.ReferenceEquals(endOfPeriodVariable, null)) {
                endOfPeriodVariable = new DateTimeVariable(endOfPeriodValues);
            }
        }

        #endregion

        #region Private Fields

        private IList<Variable> Variables { get { return Items; } }
        DateTimeVariable startOfPeriodVariable, endOfPeriodVariable;

        #endregion

        #region Methods

        /// <summary>
        /// Takes the first date/time variable as start of period and the second as end of period;
        /// any later ones are ignored.
        /// </summary>
        void Initialize() {
            foreach (Variable variable in Variables) {
                DateTimeVariable dtmVariable = variable as DateTimeVariable;
                if (object.ReferenceEquals(dtmVariable, null)) continue;
                if (object.ReferenceEquals(this.endOfPeriodVariable, null)) {
                    if (object.ReferenceEquals(this.startOfPeriodVariable, null)) {
                        this.startOfPeriodVariable = dtmVariable;
                    }
                    else {
                        this.endOfPeriodVariable = dtmVariable;
                        break;
                    }
                }
            }
            // Throws when the source has no date/time variable, since every time-based lookup
            // needs a start of period.
            if (object.ReferenceEquals(this.startOfPeriodVariable, null)) throw new InvalidOperationException("No suitable date/time variable.");
            if (object.ReferenceEquals(endOfPeriodVariable, null)) {
                endOfPeriodVariable = this.startOfPeriodVariable;
            }
            // Rows are sorted ascending by start of period because GetRowIndex runs a binary
            // search that relies on this order.
            Sort(new CollectionSortOrder(this.startOfPeriodVariable, SortOrder.Ascending));
        }

        /// <summary>
        /// Guards the public operations: the start variable is required, and a missing end variable
        /// falls back to the start, meaning instantaneous data.
        /// </summary>
        void TestVariables() {
            if (object.ReferenceEquals(startOfPeriodVariable, null)) ThrowHelper.ThrowInvalidOperation();
            if (object.ReferenceEquals(endOfPeriodVariable, null)) endOfPeriodVariable = startOfPeriodVariable;
        }
        #endregion

        #region Overriden methods

        /// <summary>
        /// Removes the variable at the specified index.
        /// </summary>
        /// <param name="index">The index of the variable to remove.</param>
        /// <exception cref="ArgumentOutOfRangeException"><paramref name="index"/> is less
        /// than 0 or greater than the number of variables in this collection.</exception>
        protected override void RemoveItem(int index) {
            if (index < 0 || index >= Items.Count) throw new ArgumentOutOfRangeException("index");
            Variable variable = Items[index];
            // Removing the start variable clears it, so later operations throw through
            // TestVariables until a new one is assigned.
            if (object.ReferenceEquals(variable, startOfPeriodVariable)) this.startOfPeriodVariable = null;
            // Checked after the start has been cleared, so removing a variable that served as both
            // start and end leaves both null.
            if (object.ReferenceEquals(variable, endOfPeriodVariable)) endOfPeriodVariable = startOfPeriodVariable;
            base.RemoveItem(index);
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// Gets or sets the variable holding the start of period time values.
        /// </summary>
        public DateTimeVariable StartOfPeriodVariable {
            get {
                return startOfPeriodVariable;
            }
            set {
                // A variable that is not yet in the collection is added first, so the start
                // variable is always one of the collection's items.
                if (!Variables.Contains(value)) {
                    Variable addedVariable = Add(value);
                }
                startOfPeriodVariable = value;
            }
        }
        /// <summary>
        /// Gets or sets the variable holding the end of period time values.
        /// </summary>
        /// <remarks>If this variable holds the same values as the <see cref="StartOfPeriodVariable"/>
        /// variable, the time series is considered to be based on instantaneous data.</remarks>
        public DateTimeVariable EndOfPeriodVariable {
            get {
                return endOfPeriodVariable;
            }
            set {
                if (!Variables.Contains(value)) {
                    Add(value);
                }
                endOfPeriodVariable = value;
            }
        }

        /// <summary>
        /// Each pair of consecutive bounds defines one output interval, so n bounds give n - 1
        /// rows. For example, four bounds give three rows.
        /// </summary>
        private TimeSeriesCollection TransformFrequency(DateTime[] bounds) {
            if (object.ReferenceEquals(bounds, null)) throw new ArgumentNullException("bounds");
            TestVariables();
            int vecLen = bounds.Length - 1;
            for (int i = 1; i < bounds.Length; i++) {
                // Bounds must be strictly increasing; equal or reversed neighbours would make an
                // empty or negative interval.
                if (bounds[i - 1] >= bounds[i]) throw Exceptions.InvalidDateTimeRange();
            }
            // Each output row starts at one bound and ends at the next, so both variables get
            // vecLen values.
            DateTime[] startValues = new DateTime[vecLen];
            Array.Copy(bounds, 0, startValues, 0, vecLen);
            DateTimeVariable dtmVariable = new DateTimeVariable(startValues);
            dtmVariable.Name = startOfPeriodVariable.Name;
            DateTime[] endValues = new DateTime[vecLen];
            Array.Copy(bounds, 1, endValues, 0, vecLen);
            DateTimeVariable endOfPeriodVariable = new DateTimeVariable(endValues);
            endOfPeriodVariable.Name = this.endOfPeriodVariable.Name;
            TimeSeriesCollection tsc = new TimeSeriesCollection(dtmVariable, endOfPeriodVariable);
            // One row index per bound; Aggregate reads consecutive pairs of these indices as the
            // row ranges of each interval.
            int[] idx = new int[vecLen + 1];
            for (int i = 0; i <= vecLen; i++) {
                // A bound before the first row maps to -1, and one after the last end of period
                // maps to Length.
                idx[i] = GetRowIndex(bounds[i]);
            }
            foreach (Variable v in this) {
                // The date variables are skipped here because the new collection already holds its
                // own start and end variables.
                if (object.ReferenceEquals(v, startOfPeriodVariable) || object.ReferenceEquals(v, this.endOfPeriodVariable)) continue;
                // Ignore variables that can't be aggregated.
                if (object.ReferenceEquals(v.Aggregator, null)) continue;
                tsc.Add(v.Aggregate(idx));
            }
            return tsc;
        }

        /// <summary>
        /// Transforms all variables of this time series collection to a time series with a
        /// different frequency.
        /// </summary>
        /// <param name="scale">A <see cref="DateTimeScale"/> instance.</param>
        /// <returns>The new time series collection.</returns>
        public TimeSeriesCollection TransformFrequency(DateTimeScale scale) {
            if (object.ReferenceEquals(scale, null)) throw new ArgumentNullException("scale");
            return TransformFrequency(scale.Bounds);
        }

        /// <summary>
        /// Transforms all variables of this time series collection to a time series with a
        /// different frequency.
        /// </summary>
        /// <param name="unit">A <see cref="DateTimeUnit"/> value.</param>
        /// <example>
        /// <code source="..\..\Statistics\Examples\CSharp\TimeSeriesAnalysisExamples.cs" region="Resample" lang="CS" title="Transforming a time series:"/>
        /// </example>
        public TimeSeriesCollection TransformFrequency(DateTimeUnit unit) {
            TestVariables();
            // Resamples across the whole sample, from the first start to the last end, including
            // both boundary intervals. This reads index 0, so an empty series throws.
            return TransformFrequency(startOfPeriodVariable[0], endOfPeriodVariable[endOfPeriodVariable.Length - 1], unit, BoundaryIntervalBehavior.Include, BoundaryIntervalBehavior.Include, 0, DateTimeUnit.None);
        }

        /// <summary>
        /// Transforms all variables of this time series collection to a time series with a
        /// different frequency.
        /// </summary>
        /// <param name="lowerBound">The start of the first interval.</param>
        /// <param name="upperBound">The end of the final interval.</param>
        /// <param name="unit">A <see cref="DateTimeUnit"/> value.</param>
        public TimeSeriesCollection TransformFrequency(DateTime lowerBound, DateTime upperBound, DateTimeUnit unit) {
            return TransformFrequency(lowerBound, upperBound, unit, BoundaryIntervalBehavior.Include, BoundaryIntervalBehavior.Include, 0, DateTimeUnit.None);
        }

        /// <summary>
        /// Transforms all variables of this time series collection to a time series with a
        /// different frequency.
        /// </summary>
        /// <param name="lowerBound">The start of the first interval.</param>
        /// <param name="upperBound">The end of the final interval.</param>
        /// <param name="unit">A <see cref="DateTimeUnit"/> value.</param>
        /// <param name="startBehavior">A <see cref="BoundaryIntervalBehavior"/> on how to treat intervals containing
        /// <paramref name="lowerBound"/>.</param>
        /// <param name="endBehavior">A <see cref="BoundaryIntervalBehavior"/> on how to treat intervals containing
        /// <paramref name="upperBound"/>.</param>
        /// <param name="offset">The offset value.</param>
        /// <param name="offsetUnit">The unit of the offset value.</param>
        public TimeSeriesCollection TransformFrequency(DateTime lowerBound, DateTime upperBound, DateTimeUnit unit, BoundaryIntervalBehavior startBehavior, BoundaryIntervalBehavior endBehavior, int offset, DateTimeUnit offsetUnit) {
            // Passes a unitCount of 1, so each interval spans exactly one unit.
            return TransformFrequency(lowerBound, upperBound, 1, unit, startBehavior, endBehavior, offset, offsetUnit);
        }

        /// <summary>
        /// Transforms all variables of this time series collection to a time series with a
        /// different frequency.
        /// </summary>
        /// <param name="lowerBound">The start of the first interval.</param>
        /// <param name="upperBound">The end of the final interval.</param>
        /// <param name="unitCount">The number of <paramref name="unit"/> units that comprise each interval.</param>
        /// <param name="unit">A <see cref="DateTimeUnit"/> value.</param>
        /// <param name="startBehavior">A <see cref="BoundaryIntervalBehavior"/> on how to treat intervals containing
        /// <paramref name="lowerBound"/>.</param>
        /// <param name="endBehavior">A <see cref="BoundaryIntervalBehavior"/> on how to treat intervals containing
        /// <paramref name="upperBound"/>.</param>
        /// <param name="offset">The offset value.</param>
        /// <param name="offsetUnit">The unit of the offset value.</param>
        public TimeSeriesCollection TransformFrequency(DateTime lowerBound, DateTime upperBound, int unitCount, DateTimeUnit unit, BoundaryIntervalBehavior startBehavior, BoundaryIntervalBehavior endBehavior, int offset, DateTimeUnit offsetUnit) {
            TestVariables();
            DateTime[] bounds = DateTimeScaleHelper.GetBounds(lowerBound, upperBound, unitCount, unit, startBehavior, endBehavior, offset, offsetUnit);
            return TransformFrequency(bounds);
        }

        /// <summary>
        /// Extracts a subset from a time series collection.
        /// </summary>
        /// <param name="dateFrom">The earliest start of period to include in the subset.</param>
        /// <param name="dateTo">The latest end of period to include in the subset.</param>
        /// <returns>The new <see cref="TimeSeriesCollection"/>.</returns>
        /// <remarks>If no values exist in the time series between
        /// <paramref name="dateFrom"/> and <paramref name="dateTo"/>, the method returns a <see cref="TimeSeriesCollection"/>
        /// with no rows. Values that are between <paramref name="dateFrom"/> and the earliest date in the time series
        /// collection, or the latest date in the time series collection and <paramref name="dateTo"/>,
        /// are ignored. If there are no suitable values, <b>null</b> is returned.</remarks>
        public TimeSeriesCollection CreateSubset(DateTime dateFrom, DateTime dateTo) {
            TestVariables();
            // GetRowIndex returns -1 before the first row and Length after the last; the next two
            // lines clamp those out-of-range cases.
            int rowFrom = GetRowIndex(dateFrom);
            if (rowFrom < 0 && dateFrom < startOfPeriodVariable[0]) rowFrom = 0;
            int rowTo = GetRowIndex(dateTo);
            if (rowTo >= endOfPeriodVariable.Length && dateTo > endOfPeriodVariable[endOfPeriodVariable.Length - 1]) rowTo = endOfPeriodVariable.Length - 1;
            // The result is null when neither clamp applied, for example when dateFrom lies after
            // the sample or dateTo lies before it.
            if (rowFrom < 0 || rowFrom >= startOfPeriodVariable.Length || rowTo < 0) {
                return null;
            }
            else {
                DateTimeVariable startOfPeriodVariable = (DateTimeVariable)this.startOfPeriodVariable.CreateSubset(rowFrom, rowTo);
                // When the source shares one variable for start and end, the subset shares one
                // too, so it stays instantaneous.
                DateTimeVariable endOfPeriodVariable = startOfPeriodVariable;
                if (!object.ReferenceEquals(this.startOfPeriodVariable, this.endOfPeriodVariable))
                    endOfPeriodVariable = (DateTimeVariable)this.endOfPeriodVariable.CreateSubset(rowFrom, rowTo);

                // Created through the parameterless constructor of the runtime type, so a derived
                // class must have one and the subset keeps that type.
                TimeSeriesCollection o = (TimeSeriesCollection)this.GetType().GetConstructor(Constants.EmptyTypeArray).Invoke(new object[0]);
                // Goes through the property setter, which adds the variable to the new collection
                // as one of its items.
                o.StartOfPeriodVariable = startOfPeriodVariable;
                o.EndOfPeriodVariable = endOfPeriodVariable;
                foreach (Variable variable in this) {
                    if (object.ReferenceEquals(variable, this.startOfPeriodVariable) || object.ReferenceEquals(variable, this.endOfPeriodVariable)) continue;
                    o.Add(variable.CreateSubset(rowFrom, rowTo));
                }
                return o;
            }
        }

        /// <summary>
        /// Returns the index of the observation (row) that contains the specified value within its interval.
        /// </summary>
        /// <param name="value">The value.</param>
        /// <returns>The zero-based index of the row that holds the measurement of the interval comprising
        /// the specified <paramref name="value"/>, or the index of the interval nearest to
        /// <b>value</b>, if it lies outside of the entire sample, or -1, if it prececes the
        /// first value in the series.</returns>
        public int GetRowIndex(DateTime value) {
            // Reads index 0, so an empty series throws instead of returning -1.
            int i = 0; int j = startOfPeriodVariable.Length - 1;
            DateTime minValue = startOfPeriodVariable[i];
            DateTime maxValue = endOfPeriodVariable[j];
            // A value after the last end of period returns Length, one past the last valid row,
            // rather than -1.
            if (value < minValue) return -1; else if (value > maxValue) return j + 1;
            // Keeps i as the row whose start is at most the value and j as the row whose start is
            // greater; the loop stops once they are neighbours.
            while (i + 1 < j) {
                int x = (i + j) / 2;
                DateTime midValue = startOfPeriodVariable[x];
                if (value < midValue)
                    j = x;
                else if (value > midValue)
                    i = x;
                else
                    return x;
            }
            // Returns i if the value falls within row i's period and j otherwise, so a value in a
            // gap between periods goes to the next row.
            if (value <= endOfPeriodVariable[i]) return i; else return j;
        }

        #region IDataRecordCollection Members

        /// <summary>
        /// Returns the index of the observation (row) that contains the specified value within its interval.
        /// </summary>
        /// <param name="value">The value.</param>
        /// <param name="startIndex">The zero-based index at which to begin the search.</param>
        /// <returns>The zero-based index of the row that holds the measurement of the interval comprising
        /// the specified <paramref name="value"/>, or the index of the interval nearest to
        /// <b>value</b>, if it lies outside of the entire sample, or -1, if it prececes the
        /// first value in the series.</returns>
        public int GetRowIndex(DateTime value, int startIndex) {
            int i = startIndex;
            // The first probe window covers about one eighth of the rows past startIndex. For
            // example, with 80 rows and startIndex 10, j is 20.
            int
                j = Math.Min(startIndex + (startOfPeriodVariable.Length >> 3), startOfPeriodVariable.Length - 1);
            DateTime
                minValue = startOfPeriodVariable[i],
                maxValue = endOfPeriodVariable[j];
            if (value < minValue) {
                // When the value lies before the window, the search range becomes rows 0 through
                // startIndex.
                j = i; maxValue = minValue;
                i = 0; minValue = startOfPeriodVariable[0];
            }
            else if (value >= maxValue) {
                // When the value lies at or after the window's end, the search range becomes the
                // window's end through the last row.
                i = j; minValue = maxValue;
                j = startOfPeriodVariable.Length - 1; maxValue = endOfPeriodVariable[j];
            }
            // Unlike the one-argument overload, a value outside the whole sample returns -1 here,
            // including a value exactly equal to the last end of period.
            if (value < minValue || value >= maxValue) return -1;
            while (i + 1 < j) {
                int x = (i + j) / 2;
                DateTime midValue = startOfPeriodVariable[x];
                if (value < midValue)
                    j = x;
                else if (value > midValue)
                    i = x;
                else
                    return x;
            }
            if (value <= endOfPeriodVariable[i]) return i; else return j;
        }
        #endregion
        #endregion
    }
}
