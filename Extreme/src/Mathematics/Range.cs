using System;

namespace Extreme.Mathematics
{
    /// <summary>
    /// A range of indexes from <see cref="StartIndex"/> to <see cref="EndIndex"/>, both
    /// included, every <see cref="Stride"/>th one; <see cref="All"/> stands for all indexes of
    /// whatever it is applied to.
    /// </summary>
    public struct Range
    {
        private readonly int startIndex;
        private readonly int endIndex;
        private readonly int stride;
        private readonly bool isAll;

        /// <summary>All indexes.</summary>
        public static readonly Range All = new Range(0, -1, 1, true);

        public Range(int startIndex, int endIndex)
            : this(startIndex, endIndex, 1, false)
        {
        }

        public Range(int startIndex, int endIndex, int stride)
            : this(startIndex, endIndex, stride, false)
        {
        }

        private Range(int startIndex, int endIndex, int stride, bool isAll)
        {
            if (stride == 0)
                throw new ArgumentOutOfRangeException("stride");
            this.startIndex = startIndex;
            this.endIndex = endIndex;
            this.stride = stride;
            this.isAll = isAll;
        }

        public int StartIndex
        {
            get { return startIndex; }
        }

        public int EndIndex
        {
            get { return endIndex; }
        }

        public int Stride
        {
            get { return stride; }
        }

        /// <summary>
        /// Checks that the <paramref name="count"/> elements from <paramref name="startIndex"/>
        /// lie within an array of <paramref name="length"/> elements.
        /// </summary>
        internal static void Check(string name, int length, int startIndex, int count)
        {
            if (startIndex < 0 || startIndex > length)
                throw new ArgumentOutOfRangeException("startIndex");
            if (count < 0 || startIndex + count > length)
                throw new ArgumentOutOfRangeException(name);
        }

        /// <summary>Gets whether the range stands for all indexes.</summary>
        public bool IsAll
        {
            get { return isAll; }
        }
    }
}
