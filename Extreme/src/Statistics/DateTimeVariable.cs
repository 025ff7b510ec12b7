using System;
using System.Collections;
using System.Collections.Generic;

namespace Extreme.Statistics
{
    /// <summary>
    /// A variable whose values are dates and times; a missing value is stored as
    /// <see cref="DateTime.MinValue"/>.
    /// </summary>
    [Serializable]
    public class DateTimeVariable : Variable
    {
        private List<DateTime> values;

        /// <summary>Initializes a variable with the given values.</summary>
        public DateTimeVariable(DateTime[] data) : this(null, data) { }

        /// <summary>Initializes a variable with the given name and values.</summary>
        public DateTimeVariable(string name, DateTime[] data) : base(name)
        {
            if (data == null)
                throw new ArgumentNullException("data");
            values = new List<DateTime>(data);
        }

        /// <summary>Initializes a view of another variable's values through a filter.</summary>
        private DateTimeVariable(DateTimeVariable source, Filter filter) : base(source.Name)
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
                    if (this[i] == DateTime.MinValue) count++;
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
            DateTimeVariable clone = new DateTimeVariable(Name, ToArray());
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
            return new DateTimeVariable(this, new Filter(UnfilteredLength, rows.Length, rows, true));
        }

        public override CategoricalVariable ToCategoricalVariable()
        {
            object[] result = new object[Length];
            for (int i = 0; i < result.Length; i++)
                result[i] = IsMissing(i) ? null : (object)this[i];
            return new CategoricalVariable(Name, result);
        }

        /// <summary>Gets the value that stands for a missing value: <see cref="DateTime.MinValue"/>; it cannot be changed.</summary>
        public override object MissingValue
        {
            get { return DateTime.MinValue; }
            set { throw new NotSupportedException(); }
        }

        public override bool IsMissing(int index)
        {
            return this[index] == DateTime.MinValue;
        }

        public override void Clear()
        {
            values.Clear();
            ResetCalculations();
        }

        public override void Insert(int index, object value)
        {
            values.Insert(index, value == null ? DateTime.MinValue : Convert.ToDateTime(value));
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
            values[index] = value == null ? DateTime.MinValue : Convert.ToDateTime(value);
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
            return values[x].CompareTo(values[y]);
        }

        #endregion

        /// <summary>Gets or sets the value at a position of the filtered, sorted variable.</summary>
        public DateTime this[int index]
        {
            get { return values[Filter == null ? index : Filter[index]]; }
            set { SetValue(value, index); }
        }

        /// <summary>Gets the sample standard deviation of the values that are not missing.</summary>
        public TimeSpan StandardDeviation { get { return Stats.StandardDeviation(GetValidValues()); } }

        /// <summary>Gets the standard deviation of the values that are not missing, as a population.</summary>
        public TimeSpan PopulationStandardDeviation { get { return Stats.PopulationStandardDeviation(GetValidValues()); } }

        private DateTime[] GetValidValues()
        {
            List<DateTime> valid = new List<DateTime>(Length);
            for (int i = 0; i < Length; i++)
                if (!IsMissing(i))
                    valid.Add(this[i]);
            return valid.ToArray();
        }

        /// <summary>Returns the values in their filtered, sorted order.</summary>
        public new DateTime[] ToArray()
        {
            DateTime[] result = new DateTime[Length];
            for (int i = 0; i < result.Length; i++)
                result[i] = this[i];
            return result;
        }
    }
}
