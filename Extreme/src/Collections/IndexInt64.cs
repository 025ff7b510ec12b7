namespace Extreme.Collections
{
    using System;

    /// <summary>
    /// The default index: the consecutive integers from a first value.
    /// </summary>
    internal sealed class IndexInt64 : Index<long>
    {
        private readonly long start;

        /// <summary>
        /// Creates the index 0, 1, ..., <paramref name="length"/> - 1.
        /// </summary>
        public IndexInt64(int length)
            : this(length, 0)
        {
        }

        /// <summary>
        /// Creates the index <paramref name="start"/>, <paramref name="start"/> + 1, ... of the
        /// specified length.
        /// </summary>
        public IndexInt64(int length, long start)
            : base(length)
        {
            if (length < 0)
                throw new ArgumentOutOfRangeException("length");
            this.start = start;
        }

        public override long GetValue(int index)
        {
            if (index < 0 || index >= Length)
                throw new ArgumentOutOfRangeException("index");
            return start + index;
        }

        public override bool TryLookup(long key, out int index)
        {
            long offset = key - start;
            if (offset >= 0 && offset < Length)
            {
                index = (int)offset;
                return true;
            }
            index = -1;
            return false;
        }

        public override bool TryLookupNearest(long key, Direction direction, out int index)
        {
            long offset = key - start;
            if (direction == Direction.Forward)
                offset = Math.Max(offset, 0);
            else
                offset = Math.Min(offset, Length - 1);
            if (offset >= 0 && offset < Length)
            {
                index = (int)offset;
                return true;
            }
            index = -1;
            return false;
        }
    }
}
