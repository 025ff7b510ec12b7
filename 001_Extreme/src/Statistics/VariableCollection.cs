using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;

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
}
