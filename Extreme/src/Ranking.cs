using System;
using Extreme.Statistics;

namespace Extreme
{
    /// <summary>
    /// Ranks of data: rank 1 for the smallest value, with a tie-breaking rule for values that
    /// count as equal. A NaN keeps the rank NaN.
    /// </summary>
    internal static class Ranking
    {
        /// <summary>
        /// Ranks <paramref name="data"/>, counting two values as tied when they differ by at most
        /// <paramref name="tolerance"/>; <paramref name="tieCorrection"/> returns the sum of
        /// t^3 - t over the groups of t tied values.
        /// </summary>
        public static double[] O(double[] data, RankTiebreaker tiebreaker, double tolerance, out double tieCorrection)
        {
            return O(data, tiebreaker, (x, y) => x - y <= tolerance, double.IsNaN, out tieCorrection);
        }

        /// <summary>
        /// Ranks <paramref name="data"/>, counting a value as tied with the one before it in
        /// sorted order when <paramref name="tied"/>(value, previous) holds.
        /// </summary>
        public static double[] O(DateTime[] data, RankTiebreaker tiebreaker, Func<DateTime, DateTime, bool> tied)
        {
            double tieCorrection;
            return O(data, tiebreaker, tied, x => false, out tieCorrection);
        }

        /// <summary>Ranks the data, as <see cref="O(double[], RankTiebreaker, double, out double)"/> does.</summary>
        public static double[] Rank(this double[] data, RankTiebreaker tiebreaker, double tolerance, out double tieCorrection)
        {
            return O(data, tiebreaker, tolerance, out tieCorrection);
        }

        private static double[] O<T>(T[] data, RankTiebreaker tiebreaker, Func<T, T, bool> tied, Func<T, bool> isMissing, out double tieCorrection)
            where T : IComparable<T>
        {
            int n = data.Length;
            double[] ranks = new double[n];
            int[] order = new int[n];
            int count = 0;
            for (int i = 0; i < n; i++)
            {
                if (isMissing(data[i]))
                    ranks[i] = double.NaN;
                else
                    order[count++] = i;
            }
            Array.Sort(order, 0, count, new ValueComparer<T>(data));
            tieCorrection = 0.0;
            Random random = null;
            int group = 0;
            for (int start = 0; start < count; )
            {
                int end = start + 1;
                while (end < count && tied(data[order[end]], data[order[end - 1]]))
                    end++;
                int t = end - start;
                group++;
                if (t > 1)
                    tieCorrection += (double)t * t * t - t;
                for (int k = start; k < end; k++)
                {
                    double rank;
                    switch (tiebreaker)
                    {
                        case RankTiebreaker.Lowest: rank = start + 1; break;
                        case RankTiebreaker.Highest: rank = end; break;
                        case RankTiebreaker.Compress: rank = group; break;
                        case RankTiebreaker.Random: rank = k + 1; break;
                        default: rank = 0.5 * (start + 1 + end); break;
                    }
                    ranks[order[k]] = rank;
                }
                if (tiebreaker == RankTiebreaker.Random && t > 1)
                {
                    // The ranks start+1..end are dealt out to the tied values in random order.
                    if (random == null) random = new Random();
                    for (int k = end - 1; k > start; k--)
                    {
                        int j = start + random.Next(k - start + 1);
                        double swap = ranks[order[k]]; ranks[order[k]] = ranks[order[j]]; ranks[order[j]] = swap;
                    }
                }
                start = end;
            }
            return ranks;
        }

        private sealed class ValueComparer<T> : System.Collections.Generic.IComparer<int> where T : IComparable<T>
        {
            private readonly T[] data;
            public ValueComparer(T[] data) { this.data = data; }
            public int Compare(int x, int y) { return data[x].CompareTo(data[y]); }
        }
    }
}
