using System;

namespace Extreme.Mathematics.Optimization
{
    /// <summary>
    /// Represents an entity in an optimization model.
    /// </summary>
    public class OptimizationModelEntity
    {
        int position;
        string name;

        internal OptimizationModelEntity(string name)
        {
            this.name = name;
        }

        /// <summary>
        /// Gets the name.
        /// </summary>
        /// <value>The name.</value>
        public string Name
        {
            get
            {
                return name;
            }
        }

        internal bool IsFixed
        {
            get
            {
                // Both bounds default to zero, so a new entity counts as fixed at zero until a
                // bound is set.
                double difference = upperBound - lowerBound;
                // An infinite bound gives an infinite difference and is never fixed, and a NaN
                // bound fails the comparison. The tolerance is double machine epsilon scaled by
                // the bound magnitudes, so bounds of 1e6 allow a gap of about 4.4e-10. Abs also
                // accepts nearly equal bounds given in reverse order.
                return !double.IsInfinity(difference) &&
                    Math.Abs(difference)
                    <= (1 + Math.Abs(lowerBound) + Math.Abs(upperBound)) * 2.220446049250313e-16;
            }
        }

        double lowerBound;

        /// <summary>
        /// Gets or sets the lower bound.
        /// </summary>
        /// <value>The lower bound.</value>
        /// <remarks>
        /// Use <see cref="double.NegativeInfinity"/> to specify that the function is
        /// unbounded from below.
        /// </remarks>
        public double LowerBound
        {
            get
            {
                return lowerBound;
            }
            set
            {
                lowerBound = value;
            }
        }

        double upperBound;

        /// <summary>
        /// Gets or sets the upper bound.
        /// </summary>
        /// <value>The upper bound.</value>
        /// <remarks>
        /// Use <see cref="double.PositiveInfinity"/> to specify that the function is
        /// unbounded from above.
        /// </remarks>
        public double UpperBound
        {
            get
            {
                return upperBound;
            }
            set
            {
                upperBound = value;
            }
        }

        /// <summary>
        /// Gets or sets the zero-based position of the entity in the
        /// optimization problem description.
        /// </summary>
        /// <value>The position.</value>
        public int Position
        {
            get
            {
                return position;
            }
            internal set
            {
                position = value;
            }
        }
    }
}
