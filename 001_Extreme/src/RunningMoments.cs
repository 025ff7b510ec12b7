using Extreme.Mathematics;

namespace Extreme
{
    /// <summary>
    /// The running moments of a sequence of values: the count n, the mean, and the sums of the
    /// second (V), third (Z) and fourth (AB) powers of the deviations from the mean. O is the
    /// count in the value type, so that the skewness is Z * Sqrt(O / V^3) and the kurtosis
    /// O * AB / V^2 - 3.
    /// </summary>
    internal struct RunningMoments<T>
    {
        public int n;
        public T Mean;
        public T V;
        public T Z;
        public T AB;

        public RunningMoments(int n, T mean, T v, T z, T ab)
        {
            this.n = n;
            this.Mean = mean;
            this.V = v;
            this.Z = z;
            this.AB = ab;
        }

        public T O
        {
            get { return Operations<T>.FromInt32(n); }
        }
    }
}
