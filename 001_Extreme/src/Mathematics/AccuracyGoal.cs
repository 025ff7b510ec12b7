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

        /// <summary>Gets the number of bits of precision.</summary>
        public int BinaryPrecision
        {
            get { return binaryPrecision; }
        }
    }
}
