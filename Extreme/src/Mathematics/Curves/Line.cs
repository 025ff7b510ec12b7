using System;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Statistics;

namespace Extreme.Mathematics.Curves
{
    /// <summary>
    /// Represents a linear function of one variable, whose value at any given
    /// position is given by <i>y</i> = <i>a</i> + <i>bx</i>.
    /// </summary>
    [Serializable]
    [Obsolete("Use the Polynomial class instead.")]
    public sealed class Line : Polynomial
    {
        /// <summary>
        /// Creates a new instance of the Line class.
        /// </summary>
        /// <param name="slope">The slope of the line.</param>
        /// <param name="valueAtZero">The value of the line at x = 0.</param>
        public Line(double slope, double valueAtZero)
            : base(new [] { valueAtZero, slope })
        {
        }
        
        /// <summary>
        /// Creates a new instance of the Line class.
        /// </summary>
        /// <param name="point">A point on the line.</param>
        /// <param name="slope">The slope of the line.</param>
        public Line(Point point, double slope)
            : base(new[] { point.Y - slope * point.X, slope })
        {
        }
        
        /// <summary>
        /// Creates a new instance of the Line class.
        /// </summary>
        /// <param name="x0">The x coordinate of a point on the line.</param>
        /// <param name="y0">The y coordinate of the point.</param>
        /// <param name="slope">The slope of the line.</param>
        public Line(double x0, double y0, double slope)
            : base(new[] { y0 - slope * x0, slope })
        {
        }

        /// <summary>
        /// Creates a new instance of the Line class.
        /// </summary>
        /// <param name="x1">The x coordinate of the first point.</param>
        /// <param name="y1">The y coordinate of the first point.</param>
        /// <param name="x2">The x coordinate of the second point.</param>
        /// <param name="y2">The y coordinate of the second point.</param>
        /// <remarks>This constructor creates a line that passes through two given points.</remarks>
        public Line(double x1, double y1, double x2, double y2)
            : base(new double[2])
        {
            // Equal x coordinates would make the slope a division by zero (a vertical line).
            if (x1 == x2)
                throw new ArgumentException(StringResources.GetString("lineSamePoints"));

            // The slope is set first because the intercept is derived from it: a = y1 - b·x1.
            Parameters[1] = (y2 - y1) / (x2 - x1);
            Parameters[0] = y1 - Parameters[1] * x1;
            // Reduce only lowers the degree for a zero slope; Slope and ValueAt still read
            // Parameters[1].
            Reduce();
        }

        /// <summary>
        /// Creates a new instance of the Line class.
        /// </summary>
        /// <param name="point1">The first point.</param>
        /// <param name="point2">The second point.</param>
        /// <remarks>This constructor creates a line that passes through two given points.</remarks>
        public Line(Point point1, Point point2)
            : base(new double[2])
        {
            if (point1.X == point2.X)
                throw new ArgumentException(StringResources.GetString("lineSamePoints"));

            Parameters[1] = (point2.Y - point1.Y) / (point2.X - point1.X);
            Parameters[0] = point1.Y - Parameters[1] * point1.X;
            Reduce();
        }

        /// <summary>
        /// Computes the value of the curve at the specified position.
        /// </summary>
        /// <param name="x">The position of the curve to evaluate.</param>
        /// <returns>a + bx, where a is the first parameter of the line, and b the second parameter.</returns>
        public override double ValueAt(double x)
        {
            return Parameters[1] * x + Parameters[0];
        }

        /// <summary>
        /// Computes the slope of the curve at the given position.
        /// </summary>
        /// <param name="x">Not used.</param>
        /// <returns>The slope, which in this case is the constant second parameter of the line.</returns>
        public override double SlopeAt(double x)
        {
            return Parameters[1];
        }

        /// <summary>
        /// Computes the integral of this linear function over the interval given by the upper
        /// and lower bounds.
        /// </summary>
        /// <param name="lowerBound">The position of the lower bound.</param>
        /// <param name="upperBound">The position of the upper bound.</param>
        /// <returns>The integral of the curve between <paramref name="lowerBound">lowerBound</paramref> and
        /// <paramref name="upperBound">upperBound</paramref>.</returns>
        public override double Integral(double lowerBound, double upperBound)
        {
            // The width times the value at the midpoint gives the exact integral of a linear
            // function, e.g. a=1, b=2 over [0,2]: 2·(1+2)=6.
            return (upperBound - lowerBound) * (Parameters[0] + 0.5 * Parameters[1] * (lowerBound + upperBound));
        }


        /// <summary>
        /// Computes the root(s) of the line.
        /// </summary>
        /// <returns>If the second parameter is 0, the method returns an empty array; otherwise, it returns
        /// an array with one element, which is the root.</returns>
        //
        public override double[] FindRoots()
        {
            // A zero slope means a horizontal line, which has no single root.
            if (Parameters[1] == 0) // In case of a divisionby zero
                return new double[0];

            // Solves a + bx = 0, e.g. a=4, b=-2 gives x=2.
            return new[] {-Parameters[0] / Parameters[1]};
        }

        /// <summary>
        /// Returns the fit of a line to the specified data using the least-squares method.
        /// </summary>
        /// <parameter name="xValues">The array of values of the independent variable.</parameter>
        /// <parameter name="yValues">The array of values of the dependent variable.</parameter>
        public static Line LeastSquaresFit(double[] xValues, double[] yValues)
        {
            if (xValues == null)
                throw new ArgumentNullException("xValues");
            
            if (yValues == null)
                throw new ArgumentNullException("yValues");
            
            // An empty array gives count 0 and a zero denominator, so it ends in the exception
            // below.
            int count = xValues.GetLength(0);

            if (count != yValues.GetLength(0))
                ThrowHelper.ThrowDimensionMismatch("xValues", "yValues");

            double sumX = 0.0;
            double sumXsquared = 0.0;
            double sumY = 0.0;
            double sumXY = 0.0;

            for (int i = 0; i < count; i++)
            {
                sumX += xValues[i];
                sumXsquared += xValues[i] * xValues[i];
                sumY += yValues[i];
                sumXY += xValues[i] * yValues[i];
            }

            // n·Σx² - (Σx)², which is zero exactly when all x values are equal (one point counts
            // too).
            double denominator = count * sumXsquared - sumX * sumX;

            if (denominator == 0)
                throw new DivideByZeroException();

            // Closed-form least-squares solution, e.g. points (0,1),(1,3),(2,5): slope 2,
            // intercept 1.
            return new Line((count * sumXY - sumX * sumY) / denominator, (sumY * sumXsquared - sumX * sumXY) / denominator);
        }

        /// <summary>
        /// Gets or sets the slope of the line.
        /// </summary>
        /// <value>The second parameter of the line.</value>
        /// <remarks>A line is defined as y = a + bx. Using this property is the same
        /// as accessing the value of the second parameter by using the <see cref="Polynomial.Parameters">Parameters</see>
        /// collection.</remarks>
        public double Slope
        {
            get
            {
                return Parameters[1];
            }

            set
            {
                Parameters[1] = value;
            }
        }

        /// <summary>
        /// Determines whether the given points are on different side of the line.
        /// </summary>
        //
        /// <returns>True if the points lie on different sides of the line, false if they are
        /// on the same side.</returns>
        //
        /// <param name="point1">The first point to use in the computation.</param>
        /// 
        /// <param name="point2">The second point to use in the computation.</param>
        public bool PassesBetween(Point point1, Point point2)
        {
            // Calls through the PolynomialBase reference; with virtual dispatch it still reaches
            // the ValueAt override.
            PolynomialBase poly = this;

            // A point lying exactly on the line counts as not below it, so a point on the line
            // paired with one above gives false.
            return ((poly.ValueAt(point1.X) < point1.Y) != (poly.ValueAt(point2.X) < point2.Y));
        }
    }
}
