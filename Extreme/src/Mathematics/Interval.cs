namespace Extreme.Mathematics
{
    using System;

    /// <summary>
    /// A closed interval of real numbers, given by its lower and upper bound.
    /// </summary>
    [Serializable]
    public struct Interval
    {
        private readonly double lowerBound;
        private readonly double upperBound;

        /// <summary>Initializes an interval from its bounds.</summary>
        public Interval(double lowerBound, double upperBound)
        {
            this.lowerBound = lowerBound;
            this.upperBound = upperBound;
        }

        /// <summary>Gets the lower bound of the interval.</summary>
        public double LowerBound { get { return lowerBound; } }

        /// <summary>Gets the upper bound of the interval.</summary>
        public double UpperBound { get { return upperBound; } }
    }
}
