namespace Extreme.Collections
{
    using System;

    /// <summary>
    /// The abstract class for all binary aggregator groups.
    /// </summary>
    public abstract class Aggregator2Group
    {
        /// <summary>
        /// When overridden in a derived class, instantiates and assigns to the aggregator argument a
        /// binary aggregator specialized for the type denoted by the type argument. Returns
        /// <see langword="true"/> if the specialized aggregator was successfully instantiated and
        /// assigned, <see langword="false"/> otherwise.
        /// </summary>
        /// <param name="type">
        /// An instance of the <see cref="Type"/> class that denotes the type for which to specialize
        /// the new aggregator.
        /// </param>
        /// <param name="aggregator">
        /// A reference (out parameter) to an <see cref="IAggregator2{T}"/> instance.
        /// </param>
        /// <returns>
        /// <see langword="true"/> if the new aggregator could be specialized, <see langword="false"/>
        /// otherwise.
        /// </returns>
        public abstract bool TrySpecialize(Type type, out IAggregator2 aggregator);

        /// <summary>
        /// Initializes a new instance of the <see cref="Aggregator2Group{T}"/> class
        /// with the specified name.
        /// </summary>
        /// <param name="name">
        /// A <see cref="string"/> denoting the name of the aggregator group.
        /// </param>
        protected Aggregator2Group(string name)
        {
            this.name = name;
        }

        /// <summary>
        /// Gets the name of the <see cref="Aggregator2Group{T}"/>.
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
        /// When overridden in a derived class returns a <see cref="Boolean"/> denoting whether the
        /// aggregator outputs non-missing zeros for empty groups. Otherwise, the output for empty
        /// groups is considered missing.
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
