using System;
using System.Collections.Generic;
using Extreme.Mathematics;

namespace Extreme.Mathematics.Curves
{
    /// <summary>
    /// Defines a base class for a curve that can be described by piecewise polynomials through a
    /// set of specified points.
    /// </summary>
    public abstract class PiecewiseCurve : Curve
    {
        /// <summary>
        /// Number of data points. The parameter array holds the x-values at [0, parameterCount),
        /// the y-values at [parameterCount, 2 * parameterCount), and any extra values after them.
        /// </summary>
        int parameterCount;
        /// <summary>
        /// This constructor stores x-values and extras only, so the base size is the x count plus
        /// the extra count, with no room for y-values.
        /// </summary>
        protected PiecewiseCurve(double[] xValues, params double[] extra):
            base(Vector.GetLength((Array)xValues) + Vector.GetLength((Array)extra))
        {
            License.EnsureLicensed();
            if (xValues == null)
                throw new ArgumentNullException("xValues");

            parameterCount = xValues.Length;
            for (int i = 0; i < parameterCount; i++)
            {
                this.Parameters.parameters[i] = xValues[i];
            }

            // The check runs once the x-values are in place and before the extras are written, so
            // out-of-order input throws before the extras are stored.
            CheckArguments("xValues", Parameters.parameters, parameterCount);

            for (int i = 0; i < extra.Length; i++)
            {
                this.Parameters.parameters[i + parameterCount] = extra[i];
            }
        }


        /// <summary>
        /// The base size is the x count plus the y count plus the extra count. The x count and the
        /// y count must match, which is checked below.
        /// </summary>
        protected PiecewiseCurve(double[] xValues, double[] yValues, params double[] extra)
            : base(Vector.GetLength((Array)xValues) + Vector.GetLength((Array)yValues) + Vector.GetLength((Array)extra))
        {
            License.EnsureLicensed();
            if (xValues == null)
                throw new ArgumentNullException("xValues");
            if (yValues == null)
                throw new ArgumentNullException("yValues");
            if (xValues.Length != yValues.Length)
                ThrowHelper.ThrowDimensionMismatch("xValues", "yValues");

            parameterCount = xValues.Length;
            // The x-values are copied first so their order can be checked before the y-values and
            // extras fill the rest of the array.
            Array.Copy(xValues, this.Parameters.parameters, parameterCount);
            CheckArguments("xValues", Parameters.parameters, parameterCount);
            Array.Copy(yValues, 0, this.Parameters.parameters, parameterCount, parameterCount);
            Array.Copy(extra, 0, this.Parameters.parameters, 2 * parameterCount, extra.Length);
        }

        /// <summary>
        /// Each point adds one x-value and one y-value, which is why the base size uses twice the
        /// point count.
        /// </summary>
        protected PiecewiseCurve(IList<Point> dataPoints, params double[] extra)
            : base(2 * Vector.GetLength<Point>(dataPoints) + Vector.GetLength((Array)extra))
        {
            License.EnsureLicensed();
            if (dataPoints == null)
                throw new ArgumentNullException("dataPoints");

            // The x part is filled from the points before the check, so the check sees only the
            // x-values in the same order as the input.
            parameterCount = dataPoints.Count;
            for (int i = 0; i < dataPoints.Count; i++)
            {
                this.Parameters.parameters[i] = dataPoints[i].X;
                this.Parameters.parameters[i + parameterCount] = dataPoints[i].Y;
            }
            CheckArguments("dataPoints", Parameters.parameters, parameterCount);

            Array.Copy(extra, 0, Parameters.parameters, 2 * parameterCount, extra.Length);
        }

        protected PiecewiseCurve(IList<Point> dataPoints, IList<double> extra)
            : base(2 * Vector.GetLength<Point>(dataPoints) + Vector.GetLength<double>(extra))
        {
            License.EnsureLicensed();
            if (dataPoints == null)
                throw new ArgumentNullException("dataPoints");
            if (extra == null)
                throw new ArgumentNullException("extra");

            parameterCount = dataPoints.Count;
            for (int i = 0; i < dataPoints.Count; i++)
            {
                this.Parameters.parameters[i] = dataPoints[i].X;
                this.Parameters.parameters[i + parameterCount] = dataPoints[i].Y;
            }
            CheckArguments("dataPoints", Parameters.parameters, parameterCount);

            // The extras start right after the y-block, at 2 * parameterCount.
            extra.CopyTo(Parameters.parameters, 2 * parameterCount);
        }

        protected PiecewiseCurve(IList<double> xValues, IList<double> yValues, params double[] extra)
            : base(Vector.GetLength<double>(xValues) + Vector.GetLength<double>(yValues) + Vector.GetLength((Array)extra))
        {
            License.EnsureLicensed();
            if (xValues == null)
                throw new ArgumentNullException("xValues");
            if (yValues == null)
                throw new ArgumentNullException("yValues");
            if (xValues.Count != yValues.Count)
                ThrowHelper.ThrowDimensionMismatch("xValues", "yValues");

            parameterCount = xValues.Count;
            xValues.CopyTo(Parameters.parameters, 0);
            CheckArguments("xValues", Parameters.parameters, parameterCount);
            for (int i = 0; i < parameterCount; i++)
            {
                this.Parameters.parameters[i + parameterCount] = yValues[i];
            }
            for (int i = 0; i < extra.Length; i++)
            {
                this.Parameters.parameters[2 * parameterCount + i] = extra[i];
            }
        }

        protected PiecewiseCurve(IList<double> xValues, IList<double> yValues, IList<double> extra)
            : base(Vector.GetLength<double>(xValues) + Vector.GetLength<double>(yValues) + Vector.GetLength<double>(extra))
        {
            License.EnsureLicensed();
            if (xValues == null)
                throw new ArgumentNullException("xValues");
            if (yValues == null)
                throw new ArgumentNullException("yValues");
            if (xValues.Count != yValues.Count)
                ThrowHelper.ThrowDimensionMismatch("xValues", "yValues");

            parameterCount = xValues.Count;
            xValues.CopyTo(Parameters.parameters, 0);
            CheckArguments("xValues", Parameters.parameters, parameterCount);
            for (int i = 0; i < parameterCount; i++)
            {
                this.Parameters.parameters[i + parameterCount] = yValues[i];
            }
            
            // In this overload the extras may be null, and then nothing is written after the
            // y-block.
            if (!(extra == null))
                for (int i = 0; i < extra.Count; i++)
                {
                    this.Parameters.parameters[2 * parameterCount + i] = extra[i];
                }
        }

        internal static ArgumentException XAscendingException()
        {
            return new ArgumentException (
                StringResources.GetString("piecewiseXAscending"));
        }

        internal static ArgumentException XAscendingException(string argumentName)
        {
            return new ArgumentException(
                string.Format (StringResources.GetString("piecewiseXAscendingNamed"), argumentName));
        }

        /// <summary>
        /// Neighbouring x-values may be equal, so the order only has to be non-decreasing. With
        /// zero or one value there is nothing to compare and nothing is thrown.
        /// </summary>
        internal static void CheckArguments(string argumentName, double[] parameters, int parameterCount)
        {
            for (int i = 1; i < parameterCount; i++)
            {
                if (parameters[i] < parameters[i - 1])
                    throw XAscendingException(argumentName);
            }
        }

        /// <summary>
        /// Only indexes in the x-block are checked. Y-values and extras may change freely. A new
        /// x-value must stay between its neighbours, and ties with them are allowed.
        /// </summary>
        protected internal override void OnParameterChanging(int index, double value)
        {
            if (index >= parameterCount)
                return;
            if (index > 0 && this.Parameters.parameters[index - 1] > value)
                throw XAscendingException();
            if (index < parameterCount - 1 && this.Parameters.parameters[index + 1] < value)
                throw XAscendingException();
        }

        /// <summary>
        /// Valid indexes run from 0 to NumberOfIntervals, which covers every data point.
        /// </summary>
        public double GetXValue(int index)
        {
            if (index < 0 || index > this.NumberOfIntervals)
                throw new ArgumentOutOfRangeException("index");
            return this.Parameters.parameters[index];
        }

        public void SetXValue(int index, double newValue)
        {
            if (index < 0 || index > this.NumberOfIntervals)
                throw new ArgumentOutOfRangeException("index");
            if (index > 0 && newValue < this.Parameters.parameters[index - 1])
                throw XAscendingException();
            // The upper neighbour is checked only when the index is below the last point, so index
            // + 1 never reads into the y-block.
            if (index < this.NumberOfIntervals && newValue > this.Parameters.parameters[index + 1])
                throw XAscendingException();
            
            // The write goes through the Parameters indexer rather than the raw array, unlike the
            // bounds checks above.
            this.Parameters[index] = newValue;
        }
                
        public Point GetDataPoint(int index)
        {
            if (index < 0 || index > this.NumberOfIntervals)
                throw new ArgumentOutOfRangeException("index");
            return new Point(this.Parameters.parameters[index], this.Parameters.parameters[this.parameterCount + index]);
        }

        public void SetDataPoint(int index, Point newValue)
        {
            if (index < 0 || index > this.NumberOfIntervals)
                throw new ArgumentOutOfRangeException("index");
            if (index > 0 && newValue.X < this.Parameters.parameters[index - 1])
                throw XAscendingException();
            if (index < this.NumberOfIntervals && newValue.X > this.Parameters.parameters[index + 1])
                throw XAscendingException();

            // The x-value is written to the raw array, while the y-value goes through the indexer.
            this.Parameters.parameters[index] = newValue.X;
            this.Parameters[index + this.parameterCount] = newValue.Y;
        }

        /// <summary>
        /// Either every new x-value is applied or none is. A failed range or order check leaves the
        /// curve as it was.
        /// </summary>
        public void SetXValues(int[] indexes, double[] newValues)
        {
            if (indexes == null)
                throw new ArgumentNullException("indexes");
            if (newValues == null)
                throw new ArgumentNullException("newValues");
            if (indexes.Length != newValues.Length)
                ThrowHelper.ThrowDimensionMismatch("indexes", "values");

            // Check that index values are within bounds.
            for (int i = 0; i < indexes.Length; i++)
            {
                if (indexes[i] < 0 || indexes[i] > this.NumberOfIntervals)
                    
                    throw new ArgumentOutOfRangeException("indexes");
            }
            
            // Copy the parameters into an array and check the result for validity,
            // before modifying the true parameters.
            double[] experiment = new double[this.NumberOfIntervals + 1];
            // The trial copy starts from the current x-values, so indexes not listed keep their
            // present values when the order is checked.
            Array.Copy(Parameters.parameters, experiment, this.NumberOfIntervals + 1);
            for (int i = 0; i < indexes.Length; i++)
            {
                // If an index appears more than once, the later value in newValues wins.
                experiment[indexes[i]] = newValues[i];
            }
            // The check runs on the whole trial x-block, so the new values must also stay in order
            // with the points they did not change.
            CheckArguments("newValues", experiment, experiment.Length);
            Array.Copy(experiment, Parameters.parameters, this.NumberOfIntervals + 1);
            if (indexes.Length > 0)
                this.Parameters[0] = this.Parameters.parameters[0]; // Trigger a publish parameters event
        }

        public double GetYValue(int index)
        {
            if (index < 0 || index > this.NumberOfIntervals)
                throw new ArgumentOutOfRangeException("index");
            return this.Parameters.parameters[index + parameterCount];
        }

        public void SetYValue(int index, double value)
        {
            if (index < 0 || index > this.NumberOfIntervals)
                throw new ArgumentOutOfRangeException("index");
            this.Parameters[index + parameterCount] = value;
        }

        public void SetYValues(int[] indexes, double[] newValues)
        {
            if (indexes == null)
                throw new ArgumentNullException("indexes");
            if (newValues == null)
                throw new ArgumentNullException("newValues");
            if (indexes.Length != newValues.Length)
                ThrowHelper.ThrowDimensionMismatch("indexes", "newValues");

            // Check that index values are within bounds.
            for (int i = 0; i < indexes.Length; i++)
            {
                if (indexes[i] < 0 || indexes[i] > this.NumberOfIntervals)

                    throw new ArgumentOutOfRangeException("indexes");
            }

            for (int i = 0; i < indexes.Length; i++)
            {
                // These writes go to the raw array directly.
                this.Parameters.parameters[indexes[i] + parameterCount] = newValues[i];
            }
            if (indexes.Length > 0)
                this.Parameters[0] = this.Parameters.parameters[0]; // Trigger a publish parameters event
            // No need to do any checking here, because we are changing the y-values, not the x-values.
        }

        public void SetDataPoints(int[] indexes, Point[] newValues)
        {
            if (indexes == null)
                throw new ArgumentNullException("indexes");
            if (newValues == null)
                throw new ArgumentNullException("newValues");
            if (indexes.Length != newValues.Length)
                ThrowHelper.ThrowDimensionMismatch("indexes", "values");

            // An empty request returns early and raises no change notification.
            if (indexes.Length == 0)
                return;


            // Copy the parameters into an array and check the result for validity,
            // before modifying the true parameters.
            double[] experiment = new double[this.NumberOfIntervals + 1];
            Array.Copy(Parameters.parameters, experiment, this.NumberOfIntervals + 1);
            for (int i = 0; i < indexes.Length; i++)
            {
                int index = indexes[i];
                // A bad index throws before anything is copied back, so the curve stays unchanged.
                if (index < 0 || index > this.NumberOfIntervals)
                    throw new ArgumentException("One of the elements of 'indexes' is out of range.");

                experiment[index] = newValues[i].X;
            }
            CheckArguments("newValues", experiment, experiment.Length);
            Array.Copy(experiment, Parameters.parameters, this.NumberOfIntervals + 1);

            // The y-values are written only after the x-check has passed, so a failed check never
            // leaves new y-values behind.
            for (int i = 0; i < indexes.Length; i++)
            {
                int index = indexes[i];
                this.Parameters.parameters[index + parameterCount] = newValues[i].Y;
            }
            // The direct array writes above do not go through the indexer, so this self-assignment
            // through it is used to publish the change once.
            this.Parameters[0] = this.Parameters.parameters[0]; // Trigger a publish parameters event
        }

        #region Integration

        /// <summary>
        /// Returns the integral between the lower and upper bound of the curve.
        /// </summary>
        /// <param name="lowerBound">
        /// The lower integration bound.
        /// </param>
        /// <param name="upperBound">
        /// The upper integration bound.
        /// </param>
        /// <returns>
        /// The value of the integral between the lower bound and the upper bound.
        /// </returns>
        public override double Integral(double lowerBound, double upperBound)
        {
            double integral = 0;
            bool invert = false;
            // Reversed bounds are swapped and the result is negated at the end. For example,
            // Integral(3, 1) returns -Integral(1, 3).
            if (lowerBound > upperBound)
            {
                double temp = lowerBound;
                lowerBound = upperBound;
                upperBound = temp;
                invert = true;
            }

            // Both bounds are mapped to the index of the interval that holds them, using the
            // x-values at or before each bound.
            int i_lowerBound = IndexOf(lowerBound);
            int i_upperBound = IndexOf(upperBound);
            
            if (i_lowerBound == i_upperBound)
            {
                // Special case if the lower and upper bound are on the same interval
                integral = IntegrateOnInterval(
                    i_lowerBound, lowerBound, upperBound);
            }
            else
            {
                // Partial integral on the first interval
                integral = IntegrateOnInterval(
                    i_lowerBound, lowerBound, Parameters.parameters[i_lowerBound + 1]);
                // The full intervals strictly between the first and last are added whole. When the
                // loop ends, i_lowerBound equals i_upperBound for the final partial piece.
                for (++i_lowerBound; i_lowerBound < i_upperBound; ++i_lowerBound)
                {
                    integral += IntegrateOnInterval(i_lowerBound);
                }
                integral += IntegrateOnInterval(
                    i_lowerBound, this.Parameters.parameters[i_lowerBound],
                    upperBound);
            }
            return (invert ? -integral : integral);
        }

        // Provides a helper method to resolve the x-value
        // into the index of the data segment containing it.
        // The result of a lazy search is stored in
        // parameterIndex.
        int parameterIndex = -1;

        /// <summary>
        /// Returns the index of the parameter for the x-value that immediately
        /// precedes (or equals) the specified x-value.
        /// </summary>
        /// <param name="x">
        /// The x-value for which the preceding index is to be determined.
        /// </param>
        /// <returns>
        /// The integer index of the parameter for the x-value that immediately
        /// precedes (or equals) <paramref name="x"/>.
        /// </returns>
        public int IndexOf(double x)
        {
            // Values below the first x-value return -1. Values at or above the last x-value return
            // NumberOfIntervals.
            if (x < Parameters.parameters[0])
                return -1;
            if (x >= Parameters.parameters[parameterCount - 1])
                return this.NumberOfIntervals;

            int pos = parameterIndex;
            // First check whether the value found last is the correct one.
            if (pos >= 0 && Parameters.parameters[pos] <= x)
            {
                // If so, determine the segment by a linear search.
                pos++;
                // The scan stops at parameterCount - 1, so the result is at most NumberOfIntervals
                // - 1 on this path.
                while (pos < parameterCount - 1 && 
                    Parameters.parameters[pos] <= x)
                {
                    pos++;
                }

                // The cache is updated only on this linear path.
                parameterIndex = --pos;
                return pos;
            }

            // Find the integer index on the increment grid whose
            // value is closest to x.
            int lowerbound = 0;
            int upperbound = parameterCount - 1;
            // Bisection keeps the rule x[lowerbound] <= x < x[upperbound]. For example, with
            // x-values {0, 1, 2, 3} and x = 1.5 it settles on lowerbound = 1.
            while (upperbound - lowerbound > 1)
            {
                int grid = (lowerbound + upperbound) / 2;

                if (Parameters.parameters[grid] <= x)
                    lowerbound = grid;
                else
                    upperbound = grid;

                // An exact hit on a run of equal x-values moves forward past the run and returns
                // its last index, so ties resolve to the rightmost equal point.
                if (Parameters.parameters[lowerbound] >= x)
                {
                    double value = Parameters.parameters[lowerbound];
                    while (Parameters.parameters[++lowerbound] == value) ;
                    pos = lowerbound - 1;
                    return pos;
                }
            }

            return lowerbound;
        }

        /// <summary>
        /// Determines the value of the integral on a sub-interval
        /// of the curve between the specified bounds.
        /// </summary>
        /// <param name="index">
        /// The integer index identifying the interval.
        /// </param>
        /// <param name="lowerBound">
        /// The lower integration bound.  This value must be contained within the interval identified by
        /// <paramref name="index"/> and less than the value of <paramref name="upperBound"/>.
        /// </param>
        /// <param name="upperBound">
        /// The upper integration bound.  This value must be contained within the interval identified by 
        /// <paramref name="index"/> and greater than the value of <paramref name="lowerBound"/>.
        /// </param>
        /// <returns>
        /// The value of the integral from <paramref name="lowerBound"/> to <paramref name="upperBound"/>.
        /// </returns>
        protected virtual double IntegrateOnInterval(int index, double lowerBound, double upperBound)
        {
            // The default integrates with the base curve over the given bounds and does not use
            // the index. Subclasses can override this per interval.
            return base.Integral(lowerBound, upperBound);
        }

        /// <summary>
        /// Determines the value of the integral on a full sub-interval
        /// of the curve.
        /// </summary>
        /// <param name="index">
        /// The integer index identifying the interval.
        /// </param>
        /// <returns>
        /// The value of the integral over the interval identified by the index.
        /// </returns>
        protected virtual double IntegrateOnInterval(int index)
        {
            // A full interval runs from x[index] to x[index + 1], so index must be at most
            // NumberOfIntervals - 1.
            return IntegrateOnInterval(index,
                this.Parameters.parameters[index], this.Parameters.parameters[index + 1]);
        }

        /// <summary>
        /// Gets the number of intervals of data that are contained
        /// in the x-coordinates of the curve. This is equal to one
        /// less than the number of specified x-coordinates.
        /// </summary>
        public int NumberOfIntervals
        {
            // For n data points there are n - 1 intervals. For example, 4 points give 3 intervals.
            get { return parameterCount - 1; }
        }

        #endregion
    }
}
