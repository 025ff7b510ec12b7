namespace Extreme.Collections
{
    /// <summary>
    /// A view of one row of a data frame.
    /// </summary>
    public sealed class DataFrameRow<R, C>
    {
        private readonly DataFrame<R, C> frame;
        private readonly int index;

        internal DataFrameRow(DataFrame<R, C> frame, int index)
        {
            this.frame = frame;
            this.index = index;
        }

        /// <summary>Gets the key of the row.</summary>
        public R Key
        {
            get { return frame.RowIndex[index]; }
        }
    }
}
