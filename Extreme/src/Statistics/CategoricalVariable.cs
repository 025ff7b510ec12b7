using System;
using System.Collections;
using System.Collections.Generic;

namespace Extreme.Statistics
{
    /// <summary>
    /// A variable whose values are levels of a <see cref="CategoricalScale"/>; each value is
    /// stored as the index of its level, and -1 marks a missing value.
    /// </summary>
    [Serializable]
    public class CategoricalVariable : Variable
    {
        private readonly CategoricalScale scale;
        private List<int> levelIndexes;

        /// <summary>
        /// Initializes a variable from values; the distinct values, in sorted order, make up the
        /// scale, and a null value is missing.
        /// </summary>
        public CategoricalVariable(string name, object[] values) : base(name)
        {
            if (values == null)
                throw new ArgumentNullException("values");
            scale = new CategoricalScale(values);
            levelIndexes = new List<int>(values.Length);
            foreach (object value in values)
                levelIndexes.Add(value == null ? -1 : scale.IndexOf(value));
        }

        /// <summary>Initializes a variable with the given scale and level indexes.</summary>
        public CategoricalVariable(CategoricalScale scale, int[] levelIndexes) : base(null)
        {
            if (scale == null)
                throw new ArgumentNullException("scale");
            if (levelIndexes == null)
                throw new ArgumentNullException("levelIndexes");
            this.scale = scale;
            this.levelIndexes = new List<int>(levelIndexes);
        }

        private CategoricalVariable(CategoricalVariable source, Filter filter) : base(source.Name)
        {
            scale = source.scale;
            levelIndexes = source.levelIndexes;
            Filter = filter;
        }

        /// <summary>Gets the levels the values are taken from.</summary>
        public CategoricalScale Scale
        {
            get { return scale; }
        }

        /// <summary>
        /// A numerical variable that is 1 where this variable has the level, 0 where it has
        /// another level, and missing (NaN) where its value is missing.
        /// </summary>
        public NumericalVariable CreateIndicatorVariable(object level)
        {
            int levelIndex = scale.IndexOf(level);
            double[] data = new double[Length];
            for (int i = 0; i < data.Length; i++)
            {
                int index = GetLevelIndex(i);
                data[i] = index < 0 ? double.NaN : index == levelIndex ? 1.0 : 0.0;
            }
            return new NumericalVariable(Name, data, true);
        }

        /// <summary>Returns the index in the scale of the value at a position, or -1 when it is missing.</summary>
        public int GetLevelIndex(int index)
        {
            return levelIndexes[Filter == null ? index : Filter[index]];
        }

        #region Variable members

        public override int CountMissing
        {
            get
            {
                int count = 0;
                for (int i = 0; i < Length; i++)
                    if (GetLevelIndex(i) < 0) count++;
                return count;
            }
        }

        public override int CountValid
        {
            get { return Length - CountMissing; }
        }

        public override int UnfilteredLength
        {
            get { return levelIndexes.Count; }
        }

        public override Variable Clone()
        {
            int[] indexes = new int[Length];
            for (int i = 0; i < indexes.Length; i++)
                indexes[i] = GetLevelIndex(i);
            CategoricalVariable clone = new CategoricalVariable(scale, indexes);
            clone.Name = Name;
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
            return new CategoricalVariable(this, new Filter(UnfilteredLength, rows.Length, rows, true));
        }

        public override CategoricalVariable ToCategoricalVariable()
        {
            return this;
        }

        /// <summary>Gets the value that stands for a missing value: null; it cannot be changed.</summary>
        public override object MissingValue
        {
            get { return null; }
            set { throw new NotSupportedException(); }
        }

        public override bool IsMissing(int index)
        {
            return GetLevelIndex(index) < 0;
        }

        public override void Clear()
        {
            levelIndexes.Clear();
            ResetCalculations();
        }

        public override void Insert(int index, object value)
        {
            levelIndexes.Insert(index, LevelIndexOf(value));
            ResetCalculations();
        }

        public override void RemoveAt(int index)
        {
            levelIndexes.RemoveAt(index);
            ResetCalculations();
        }

        public override object GetValueUnfiltered(int index)
        {
            int level = levelIndexes[index];
            return level < 0 ? null : scale[level];
        }

        public override void SetValueUnfiltered(object value, int index)
        {
            levelIndexes[index] = LevelIndexOf(value);
            ResetCalculations();
        }

        public override IEnumerator GetEnumerator()
        {
            for (int i = 0; i < Length; i++)
                yield return GetValue(i);
        }

        public override bool IsSortable
        {
            get { return true; }
        }

        /// <summary>Compares two unfiltered rows by the order of their levels; a missing value sorts first.</summary>
        public override int Compare(int x, int y)
        {
            return levelIndexes[x].CompareTo(levelIndexes[y]);
        }

        #endregion

        // A value that is not a level of the scale is refused.
        private int LevelIndexOf(object value)
        {
            if (value == null)
                return -1;
            int level = scale.IndexOf(value);
            if (level < 0)
                throw new ArgumentOutOfRangeException("value");
            return level;
        }
    }

    /// <summary>
    /// The ordered levels that the values of a <see cref="CategoricalVariable"/> are taken from.
    /// </summary>
    [Serializable]
    public class CategoricalScale
    {
        private readonly List<object> levels = new List<object>();

        /// <summary>Initializes a scale of the distinct non-null values, in sorted order.</summary>
        public CategoricalScale(object[] values)
        {
            foreach (object value in values)
                if (value != null && !levels.Contains(value))
                    levels.Add(value);
            levels.Sort((x, y) => Comparer.Default.Compare(x, y));
        }

        /// <summary>Gets the number of levels.</summary>
        public int Count
        {
            get { return levels.Count; }
        }

        /// <summary>Gets the level at an index.</summary>
        public object this[int index]
        {
            get { return levels[index]; }
        }

        /// <summary>Returns the index of a level, or -1.</summary>
        public int IndexOf(object level)
        {
            return levels.IndexOf(level);
        }
    }
}
