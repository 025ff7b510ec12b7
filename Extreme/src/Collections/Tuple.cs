namespace Extreme.Collections
{
    using System;

    /// <summary>
    /// Represents a tuple with two items.
    /// </summary>
    public struct Tuple<T1, T2>
    {
        private T1 item1;
        private T2 item2;

        /// <summary>
        /// Initializes a new instance of the <see cref="Extreme.Collections.Tuple"/> struct.
        /// </summary>
        /// <param name="item1">Item1.</param>
        /// <param name="item2">Item2.</param>
        public Tuple(T1 item1, T2 item2)
        {
            this.item1 = item1;
            this.item2 = item2;
        }

        /// <summary>
        /// The first item.
        /// </summary>
        /// <value>The item1.</value>
        public T1 Item1
        {
            get { return this.item1; }
        }

        /// <summary>
        /// The second item.
        /// </summary>
        /// <value>The item2.</value>
        public T2 Item2
        {
            get { return this.item2; }
        }
    }

    /// <summary>
    /// Represents a tuple with three items.
    /// </summary>
    public struct Tuple<T1, T2, T3>
    {
        private T1 item1;
        private T2 item2;
        private T3 item3;

        /// <summary>
        /// Initializes a new instance of the <see cref="Extreme.Collections.Tuple"/> struct.
        /// </summary>
        /// <param name="item1">Item1.</param>
        /// <param name="item2">Item2.</param>
        /// <param name="item3">Item3.</param>
        public Tuple(T1 item1, T2 item2, T3 item3)
        {
            this.item1 = item1;
            this.item2 = item2;
            this.item3 = item3;
        }

        /// <summary>
        /// The first item.
        /// </summary>
        /// <value>The item1.</value>
        public T1 Item1
        {
            get { return this.item1; }
        }

        /// <summary>
        /// The second item.
        /// </summary>
        /// <value>The item2.</value>
        public T2 Item2
        {
            get { return this.item2; }
        }

        /// <summary>
        /// The third item.
        /// </summary>
        /// <value>The item3.</value>
        public T3 Item3
        {
            get { return this.item3; }
        }
    }
}
