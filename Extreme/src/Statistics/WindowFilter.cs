using System;

namespace Extreme.Statistics
{
    /// <summary>
    /// Represents a filter that always retains the last N items and discards all
    /// others.
    /// </summary>
    public class WindowFilter : Filter
    {
        /// <summary>
        /// Window length set once by the constructors; SetStartIndex keeps at most this many items
        /// ending at the current index.
        /// </summary>
        int maxLength;
        int maxUnfilteredLength = int.MaxValue;

        /// <summary>
        /// Initializes a new instance of <see cref="WindowFilter"/> with a given
        /// moving window length.
        /// </summary>
        /// <param name="length">
        /// The moving window length.
        /// </param>
        public WindowFilter(int length)
            : base(length, 0, length)
        {
            maxLength = length;
        }

        /// <summary>
        /// Initializes a new instance of <see cref="WindowFilter"/> with a given
        /// moving window length and an upper bound on the displayed items.
        /// </summary>
        /// <param name="length">
        /// The moving window length.
        /// </param>
        /// <param name="maxUnfilteredLength">
        /// The threshold length above which data is displayed without the effect
        /// of the filter.
        /// </param>
        public WindowFilter(int length, int maxUnfilteredLength)
            : base(length, 0, length)
        {
            maxLength = length;
            this.maxUnfilteredLength = maxUnfilteredLength;
        }

        /// <summary>
        /// Moves the window so it ends at value. Example: maxLength 5, value 12 gives StartIndex 7
        /// and EndIndex 12; value 3 gives StartIndex 0, since the start is clamped at zero.
        /// </summary>
        internal void SetStartIndex(int value)
        {
            Length = value;
            StartIndex = Math.Max(0, value - maxLength);
            EndIndex = value;
        }
    }
}
