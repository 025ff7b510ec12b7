using Extreme.Collections;

namespace Extreme.Mathematics
{
    /// <summary>
    /// Element operations on array slices.
    /// </summary>
    internal static class ArrayFunctions
    {
        /// <summary>y[i] := x[i] + value for the first n elements (x and y may be the same slice).</summary>
        public static void Add(int n, ArraySlice<double> x, double value, ArraySlice<double> y)
        {
            for (int i = 0; i < n; i++)
                y[i] = x[i] + value;
        }
    }
}
