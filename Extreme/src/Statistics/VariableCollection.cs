using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;

namespace Extreme.Statistics
{
    /// <summary>
    /// A collection of variables, reachable by position or by name, with a filter that its
    /// variables share.
    /// </summary>
    [Serializable]
    public class VariableCollection : Collection<Variable>
    {
        private readonly int capacity = Int32.MaxValue;
        private Filter filter;

        /// <summary>Initializes an empty collection.</summary>
        public VariableCollection() { }

        /// <summary>Initializes an empty collection that takes at most <paramref name="capacity"/> variables.</summary>
        public VariableCollection(int capacity)
        {
            if (capacity < 0)
                throw new ArgumentOutOfRangeException("capacity");
            this.capacity = capacity;
        }

        /// <summary>Initializes a collection with the given variables.</summary>
        public VariableCollection(IEnumerable<Variable> variables)
        {
            AddRange(variables);
        }

        /// <summary>
        /// Initializes a collection with one variable for each column of a table: numbers give
        /// numerical variables, dates date/time variables, anything else categorical variables.
        /// </summary>
        public VariableCollection(DataTable dataTable, IFormatProvider provider)
        {
            if (dataTable == null)
                throw new ArgumentNullException("dataTable");
            foreach (DataColumn column in dataTable.Columns)
            {
                object[] values = new object[dataTable.Rows.Count];
                for (int row = 0; row < values.Length; row++)
                    values[row] = dataTable.Rows[row][column];
                Add(CreateVariable(column.ColumnName, column.DataType, values, provider));
            }
        }

        /// <summary>
        /// Initializes a collection with one variable for each field of the rows that
        /// <paramref name="reader"/> returns, as the table constructor does.
        /// </summary>
        public VariableCollection(IDataReader reader, IFormatProvider provider)
        {
            if (reader == null)
                throw new ArgumentNullException("reader");
            List<object>[] columns = new List<object>[reader.FieldCount];
            for (int i = 0; i < columns.Length; i++)
                columns[i] = new List<object>();
            while (reader.Read())
                for (int i = 0; i < columns.Length; i++)
                    columns[i].Add(reader.GetValue(i));
            for (int i = 0; i < columns.Length; i++)
                Add(CreateVariable(reader.GetName(i), reader.GetFieldType(i), columns[i].ToArray(), provider));
        }

        private static Variable CreateVariable(string name, Type type, object[] values, IFormatProvider provider)
        {
            switch (Type.GetTypeCode(type))
            {
                case TypeCode.Byte: case TypeCode.SByte: case TypeCode.Int16: case TypeCode.UInt16:
                case TypeCode.Int32: case TypeCode.UInt32: case TypeCode.Int64: case TypeCode.UInt64:
                case TypeCode.Single: case TypeCode.Double: case TypeCode.Decimal:
                    double[] numbers = new double[values.Length];
                    for (int i = 0; i < numbers.Length; i++)
                        numbers[i] = values[i] is DBNull || values[i] == null ? double.NaN : Convert.ToDouble(values[i], provider);
                    return new NumericalVariable(name, numbers, true);
                case TypeCode.DateTime:
                    DateTime[] dates = new DateTime[values.Length];
                    for (int i = 0; i < dates.Length; i++)
                        dates[i] = values[i] is DBNull || values[i] == null ? DateTime.MinValue : Convert.ToDateTime(values[i], provider);
                    return new DateTimeVariable(name, dates);
                default:
                    for (int i = 0; i < values.Length; i++)
                        if (values[i] is DBNull) values[i] = null;
                    return new CategoricalVariable(name, values);
            }
        }

        /// <summary>Adds a variable and returns it.</summary>
        public new Variable Add(Variable variable)
        {
            base.Add(variable);
            return variable;
        }

        /// <summary>
        /// Sorts the rows of every variable in the collection by the values of the variable that
        /// <paramref name="sortOrder"/> names.
        /// </summary>
        public void Sort(CollectionSortOrder sortOrder)
        {
            if (sortOrder == null)
                throw new ArgumentNullException("sortOrder");
            Variable key = sortOrder.Variable;
            int length = key.UnfilteredLength;
            int[] order = new int[length];
            for (int i = 0; i < length; i++)
                order[i] = i;
            // Rows with equal keys keep their order.
            Comparison<int> compare = (x, y) =>
            {
                int result = key.Compare(x, y);
                if (sortOrder.SortOrder == SortOrder.Descending) result = -result;
                return result != 0 ? result : x.CompareTo(y);
            };
            Array.Sort(order, compare);
            foreach (Variable variable in this)
            {
                if (variable.UnfilteredLength != length)
                    throw new Extreme.Mathematics.DimensionMismatchException(Extreme.Mathematics.DimensionType.Length, variable.Name, Extreme.Mathematics.DimensionType.Length, key.Name);
                object[] values = new object[length];
                for (int i = 0; i < length; i++)
                    values[i] = variable.GetValueUnfiltered(order[i]);
                for (int i = 0; i < length; i++)
                    variable.SetValueUnfiltered(values[i], i);
            }
        }

        /// <summary>Adds the given variables in order.</summary>
        public void AddRange(IEnumerable<Variable> variables)
        {
            if (variables == null)
                throw new ArgumentNullException("variables");
            foreach (Variable variable in variables)
                Add(variable);
        }

        /// <summary>Gets the variable with the given name.</summary>
        public Variable this[string name]
        {
            get
            {
                foreach (Variable variable in this)
                    if (variable.Name == name)
                        return variable;
                throw new KeyNotFoundException(name);
            }
        }

        /// <summary>Gets the observations: the rows across the variables of the collection.</summary>
        public ObservationCollection Observations
        {
            get { return new ObservationCollection(this); }
        }

        /// <summary>Gets or sets the filter the variables of the collection share.</summary>
        public Filter Filter
        {
            get { return filter; }
            set { filter = value; }
        }

        protected override void InsertItem(int index, Variable item)
        {
            if (item == null)
                throw new ArgumentNullException("item");
            if (Count >= capacity)
                throw new InvalidOperationException(StringResources.GetString("colCapacityExceeded"));
            base.InsertItem(index, item);
        }
    }

    /// <summary>
    /// Names the variable and the direction that a <see cref="VariableCollection"/> is sorted by.
    /// </summary>
    public class CollectionSortOrder
    {
        private readonly Variable variable;
        private readonly SortOrder sortOrder;

        /// <summary>Initializes a sort by <paramref name="variable"/> in the given direction.</summary>
        public CollectionSortOrder(Variable variable, SortOrder sortOrder)
        {
            if (variable == null)
                throw new ArgumentNullException("variable");
            this.variable = variable;
            this.sortOrder = sortOrder;
        }

        /// <summary>Gets the variable whose values give the order.</summary>
        public Variable Variable
        {
            get { return variable; }
        }

        /// <summary>Gets the direction of the sort.</summary>
        public SortOrder SortOrder
        {
            get { return sortOrder; }
        }
    }

    /// <summary>
    /// The observations of a <see cref="VariableCollection"/>: one for each position of its
    /// variables.
    /// </summary>
    public class ObservationCollection
    {
        private readonly VariableCollection variables;

        internal ObservationCollection(VariableCollection variables)
        {
            this.variables = variables;
        }

        /// <summary>Gets the number of observations: the length of the variables (0 without any).</summary>
        public int Count
        {
            get { return variables.Count == 0 ? 0 : variables[0].Length; }
        }
    }

    /// <summary>
    /// One observation of a <see cref="VariableCollection"/>: the values of its variables at one
    /// position, read and written by variable name.
    /// </summary>
    public class Observation
    {
        private readonly VariableCollection variables;
        private readonly int index;

        internal Observation(VariableCollection variables, int index)
        {
            this.variables = variables;
            this.index = index;
        }

        /// <summary>Gets or sets the value of the named variable in this observation.</summary>
        public object this[string name]
        {
            get { return variables[name].GetValue(index); }
            set { variables[name].SetValue(value, index); }
        }
    }
}

