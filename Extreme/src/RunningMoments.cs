using Extreme.Mathematics;

namespace Extreme
{
    /// <summary>
    /// The running moments of a sequence of values: the count n, the mean, and the sums of the
    /// second (M2), third (M3) and fourth (M4) powers of the deviations from the mean. Count is the
    /// count in the value type, so that the skewness is M3 * Sqrt(Count / M2^3) and the kurtosis
    /// Count * M4 / M2^2 - 3.
    /// </summary>
    internal struct RunningMoments<T>
    {
        public int n;
        public T Mean;
        public T M2;
        public T M3;
        public T M4;

        public RunningMoments(int n, T mean, T v, T z, T ab)
        {
            this.n = n;
            this.Mean = mean;
            this.M2 = v;
            this.M3 = z;
            this.M4 = ab;
        }

        public T Count
        {
            get { return Operations<T>.FromInt32(n); }
        }
    }
}
