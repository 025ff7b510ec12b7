namespace Extreme
{
    partial class SparseSingularLUDecomposition
    {
        int minimumOrderedSize;

        /// <summary>
        /// The smallest column count for which the fill-reducing column ordering is computed;
        /// smaller matrices are factorized in their natural column order.
        /// </summary>
        internal int get_MinimumOrderedSize()
        {
            return minimumOrderedSize;
        }

        internal void set_MinimumOrderedSize(int value)
        {
            minimumOrderedSize = value;
        }
    }
}
