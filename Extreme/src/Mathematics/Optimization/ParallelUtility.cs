using System;

namespace Extreme.Mathematics.Optimization
{
    /// <summary>
    /// Checks the degree of parallelism that an implementation is given.
    /// </summary>
    internal static class ParallelUtility
    {
        /// <summary>
        /// Returns a valid maximum degree of parallelism: -1 (no limit) becomes the processor
        /// count; zero and other negative values are refused.
        /// </summary>
        public static int ValidatedDegreeOfParallelism(int value)
        {
            if (value == -1)
                return Environment.ProcessorCount;
            if (value < 1)
                throw new ArgumentOutOfRangeException("value");
            return value;
        }
    }
}
