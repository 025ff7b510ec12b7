namespace Extreme.Mathematics
{
    /// <summary>
    /// The precision wanted of an arbitrary precision result, in bits.
    /// </summary>
    public struct AccuracyGoal
    {
        private readonly int binaryPrecision;

        internal AccuracyGoal(int binaryPrecision)
        {
            this.binaryPrecision = binaryPrecision;
        }

        /// <summary>
        /// Gets whether the goal has no precision of its own, so that a result takes the precision
        /// of its operands.
        /// </summary>
        public bool InheritFromOperands
        {
            get { return binaryPrecision <= 0; }
        }

        /// <summary>Gets the number of bits of precision.</summary>
        public int BinaryPrecision
        {
            get { return binaryPrecision; }
        }
    }
}
