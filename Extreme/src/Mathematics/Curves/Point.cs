using System;

namespace Extreme.Mathematics.Curves
{
    /// <summary>
    /// A point in the plane, given by its X and Y coordinates.
    /// </summary>
    [Serializable]
    public struct Point
    {
        readonly double x;
        readonly double y;

        /// <summary>Initializes a point from its coordinates.</summary>
        public Point(double x, double y)
        {
            this.x = x;
            this.y = y;
        }

        /// <summary>Gets the X coordinate.</summary>
        public double X { get { return x; } }

        /// <summary>Gets the Y coordinate.</summary>
        public double Y { get { return y; } }
    }
}
