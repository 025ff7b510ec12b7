namespace Extreme.Collections
{
    using System;

    /// <summary>
    /// The abstract class for all aggregator groups.
    /// </summary>
    public abstract class AggregatorGroup
    {
        /// <summary>
        /// When overridden in a derived class, instantiates and assigns to the aggregator argument an
        /// aggregator specialized for the type denoted by the type argument. Returns
        /// <see langword="true"/> if the specialized aggregator was successfully instantiated and
        /// assigned, <see langword="false"/> otherwise.
        /// </summary>
        /// <param name="type">
        /// An instance of the <see cref="Type"/> class that denotes the type for which to specialize
        /// the new aggregator.
        /// </param>
        /// <param name="aggregator">
        /// A reference (out parameter) to an <see cref="IAggregator{T}"/> instance.
        /// </param>
        /// <returns>
        /// <see langword="true"/> if the new aggregator could be specialized, <see langword="false"/>
        /// otherwise.
        /// </returns>
        public abstract bool TrySpecialize(Type type, out IAggregator aggregator);

        /// <summary>
        /// Initializes a new instance of the <see cref="AggregatorGroup{T}"/> class
        /// with the specified name.
        /// </summary>
        /// <param name="name">
        /// A <see cref="string"/> indicating the name of the aggregator group.
        /// </param>
        protected AggregatorGroup(string name)
        {
            this.name = name;
        }

        /// <summary>
        /// Gets the name of the <see cref="AggregatorGroup{T}"/>.
        /// </summary>
        /// <value>
        /// A <see cref="string"/> denoting the name of the aggregator group.
        /// </value>
        public string Name
        {
            get
            {
                return this.name;
            }
        }

        private string name;

        /// <summary>
        /// When overridden in a derived class returns a <see cref="Boolean"/> value denoting whether the
        /// aggregator is supposed to output non-missing zeros for empty groups. Otherwise, the output for
        /// empty groups is considered missing (aggregating empty groups provides a reasonable alternative
        /// way to produce empty groups in output that has the same group levels as the input).
        /// </summary>
        /// <value>
        /// A <see cref="Boolean"/> value.
        /// </value>
        public virtual bool EmptyGroupsHaveValue
        {
            get
            {
                return false;
            }
        }
    }
}
