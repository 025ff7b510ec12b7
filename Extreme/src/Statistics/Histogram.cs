using System;
using System.Collections.Generic;

namespace Extreme.Statistics
{
    /// <summary>
    /// A count of values in adjacent bins; each bin holds the values from its lower bound up to,
    /// but not including, its upper bound.
    /// </summary>
    public class Histogram
    {
        private readonly List<HistogramBin> bins = new List<HistogramBin>();

        /// <summary>
        /// Initializes a histogram of <paramref name="numberOfBins"/> bins of equal width from
        /// <paramref name="lowerBound"/> to <paramref name="upperBound"/>.
        /// </summary>
        public Histogram(double lowerBound, double upperBound, int numberOfBins)
        {
            if (numberOfBins <= 0)
                throw new ArgumentOutOfRangeException("numberOfBins");
            if (!(upperBound > lowerBound))
                throw new ArgumentOutOfRangeException("upperBound");
            double width = (upperBound - lowerBound) / numberOfBins;
            for (int i = 0; i < numberOfBins; i++)
                bins.Add(new HistogramBin(lowerBound + i * width, i == numberOfBins - 1 ? upperBound : lowerBound + (i + 1) * width));
        }

        /// <summary>
        /// Initializes a histogram with the given bounds: bin i runs from bounds[i] to bounds[i + 1].
        /// </summary>
        public Histogram(double[] bounds)
        {
            if (bounds == null)
                throw new ArgumentNullException("bounds");
            if (bounds.Length < 2)
                throw new ArgumentException("bounds");
            for (int i = 0; i + 1 < bounds.Length; i++)
            {
                if (!(bounds[i + 1] > bounds[i]))
                    throw new ArgumentException("bounds");
                bins.Add(new HistogramBin(bounds[i], bounds[i + 1]));
            }
        }

        /// <summary>Gets the bins, from the lowest up.</summary>
        public IList<HistogramBin> Bins
        {
            get { return bins.AsReadOnly(); }
        }

        /// <summary>Gets the sum of the values of all bins.</summary>
        public double TotalValue
        {
            get
            {
                double total = 0.0;
                foreach (HistogramBin bin in bins)
                    total += bin.Value;
                return total;
            }
        }

        /// <summary>Gets the bounds of the bins: the lower bound of each and the upper bound of the last.</summary>
        public double[] GetBounds()
        {
            double[] bounds = new double[bins.Count + 1];
            for (int i = 0; i < bins.Count; i++)
                bounds[i] = bins[i].LowerBound;
            bounds[bins.Count] = bins[bins.Count - 1].UpperBound;
            return bounds;
        }

        /// <summary>
        /// Adds <paramref name="amount"/> to the bin that holds <paramref name="value"/>; a value
        /// outside every bin is left out.
        /// </summary>
        public void Increment(double value, double amount)
        {
            int index = FindBin(value);
            if (index >= 0)
                bins[index].Value += amount;
        }

        /// <summary>Counts each value of the variable that is not missing in its bin.</summary>
        public void Tabulate(NumericalVariable variable)
        {
            if (variable == null)
                throw new ArgumentNullException("variable");
            for (int i = 0; i < variable.Length; i++)
                if (!variable.IsMissing(i))
                    Increment(variable[i], 1.0);
        }

        /// <summary>Returns the index of the bin that holds <paramref name="value"/>, or -1.</summary>
        private int FindBin(double value)
        {
            int low = 0, high = bins.Count - 1;
            while (low <= high)
            {
                int middle = (low + high) / 2;
                if (value < bins[middle].LowerBound)
                    high = middle - 1;
                else if (value >= bins[middle].UpperBound)
                    low = middle + 1;
                else
                    return middle;
            }
            return -1;
        }
    }

    /// <summary>
    /// One bin of a <see cref="Histogram"/>: its bounds and the value counted in it.
    /// </summary>
    public sealed class HistogramBin
    {
        private readonly double lowerBound, upperBound;
        private double value;

        internal HistogramBin(double lowerBound, double upperBound)
        {
            this.lowerBound = lowerBound;
            this.upperBound = upperBound;
        }

        /// <summary>Gets the lower bound of the bin, which the bin holds.</summary>
        public double LowerBound
        {
            get { return lowerBound; }
        }

        /// <summary>Gets the upper bound of the bin, which the bin does not hold.</summary>
        public double UpperBound
        {
            get { return upperBound; }
        }

        /// <summary>Gets the value counted in the bin.</summary>
        public double Value
        {
            get { return value; }
            internal set { this.value = value; }
        }
    }
}
