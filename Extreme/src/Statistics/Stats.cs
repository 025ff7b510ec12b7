using System;
using System.Collections.Generic;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Statistics.Distributions;

namespace Extreme.Statistics
{
    /// <summary>
    /// Provides basic statistical functions for data analysis.
    /// </summary>
    public static class Stats
    {
        private static int[] quartilePercents = new int[] { 25, 75 };

        private const double MachineEpsilon = 2.220446049250313e-16;

        #region Simple Calculations

        /// <summary>
        /// Calculates the sum of the data values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The sum of the values.</returns>
        public static double Sum(IEnumerable<double> data)
        {
            ArgumentCheck.NotNull(data, "data");
            double sum = 0;

            foreach (double value in data)
                sum += value;

            return sum;
        }

        /// <summary>
        /// Calculates the sum of the data values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The sum of the values.</returns>
        public static double Sum(double[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            double sum = 0;

            for (int i = 0; i < data.Length; i++)
                sum += data[i];

            return sum;
        }

        /// <summary>
        /// Calculates the sum of the data values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The sum of the values.</returns>
        public static long Sum(int[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            // A long accumulator keeps sums of many large int values from wrapping.
            long sum = 0;

            for (int i = 0; i < data.Length; i++)
                sum += data[i];

            return sum;
        }

        /// <summary>
        /// Calculates the sum of the data values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The sum of the values.</returns>
        public static double Sum(Vector data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.Sum();
        }

        /// <summary>
        /// Calculates the sum of the data values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The sum of the values.</returns>
        public static double Sum(NumericalVariable data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.Sum;
        }

        /// <summary>
        /// Calculates the arithmetic mean of the values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The arithmetic mean of the values.</returns>
        public static double Mean(IEnumerable<double> data)
        {
            ArgumentCheck.NotNull(data, "data");
            double total = 0;
            int n = 0;
            foreach (double value in data)
            {
                total += value;
                n++;
            }
            // An empty sequence gives 0/0, which is NaN, consistent with the array overloads.
            return total / n;
        }

        /// <summary>
        /// Calculates the arithmetic mean of the values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The arithmetic mean of the values.</returns>
        public static double Mean(double[] data)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return double.NaN;

            return Sum(data) / data.Length;
        }

        /// <summary>
        /// Calculates the arithmetic mean of the values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The arithmetic mean of the values.</returns>
        public static double Mean(int[] data)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return double.NaN;

            return (double)Sum(data) / data.Length;
        }

        /// <summary>
        /// Calculates the arithmetic mean of the values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The arithmetic mean of the values.</returns>
        public static DateTime Mean(DateTime[] data)
        {
            ArgumentCheck.NotNull(data, "data");

            // An empty array maps to DateTime.MinValue, because DateTime has no NaN.
            if (data.Length == 0)
                return DateTime.MinValue;

            // Ticks are averaged in double so that summing many dates cannot overflow a long. The
            // mean is truncated to a whole tick.
            double total = 0;
            for (int i = 0; i < data.Length; i++)
                total += data[i].Ticks;

            return new DateTime((long)(total / data.Length));
        }

        /// <summary>
        /// Calculates the arithmetic mean of the values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The arithmetic mean of the values.</returns>
        public static double Mean(Vector data)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return double.NaN;

            return Sum(data) / data.Length;
        }

        /// <summary>
        /// Calculates the arithmetic mean of the values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The arithmetic mean of the values.</returns>
        public static double Mean(NumericalVariable data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.Mean;
        }

        /// <summary>
        /// Calculates the means along each row.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>A vector containing the means along each row.</returns>
        public static DenseVector RowMeans(Matrix data)
        {
            ArgumentCheck.NotNull(data, "data");

            // With no columns a row mean is undefined, so each entry is NaN.
            if (data.ColumnCount == 0)
                return new ConstantVector(data.RowCount, double.NaN).ToDenseVector();

            // The matrix is multiplied by a column of 1/columnCount, which averages each row in
            // one product.
            return (DenseVector)(data * new ConstantVector(data.ColumnCount, 1.0 / data.ColumnCount));
        }

        /// <summary>
        /// Calculates the means along each column.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>A vector containing the means along each column.</returns>
        public static DenseVector ColumnMeans(Matrix data)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.RowCount == 0)
                return new ConstantVector(data.ColumnCount, double.NaN).ToDenseVector();

            // A row of 1/rowCount is multiplied by the matrix, which averages each column.
            return (DenseVector)(new ConstantVector(data.RowCount, 1.0 / data.RowCount) * data);
        }

        /// <summary>
        /// Calculates the geometric mean value of the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The geometric mean.</returns>
        public static double GeometricMean(double[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            const double magnitude = 1099511627776d;
            const double reciprocal = 1 / magnitude;
            // An empty input yields 1, the neutral element of a product, rather than NaN.
            if (data.Length == 0)
                return 1.0;

            // find smaller values
            int smallCount = 0;
            double total = data[0];
            // A zero anywhere makes the geometric mean zero, so the scan stops at the first zero.
            // Only values after the first are checked for sign.
            if (total == 0.0)
                return 0.0;
            for (int i = 1; i < data.Length; ++i)
            {
                double value = data[i];
                if (value < 0.0) throw new ArgumentException(StringResources.GetString("notAllPositiveOrZero"));
                if (value == 0.0) return 0.0;
                total *= value;
                while (total < reciprocal)
                {
                    total *= magnitude;
                    ++smallCount;
                }
                while (total > magnitude)
                {
                    total *= reciprocal;
                    --smallCount;
                }
            }

            total = Math.Pow(total, 1.0 / data.Length);
            // 27.725887222397812 is 40·ln 2, so this multiplies by 2^(-40·smallCount/n). That
            // restores the scale factors removed in the loop after the n-th root is taken.
            // Example: n = 4 and two upward rescales give a factor of 2^(-20).
            if (smallCount != 0)
                total *= Math.Exp(
                  -27.725887222397812 * smallCount / data.Length);
            return total;
        }

        /// <summary>
        /// Calculates the geometric mean value of the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The geometric mean.</returns>
        public static double GeometricMean(int[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            // Uses the same 2^40 range-keeping scheme as the double[] overload. Each integer is
            // widened to double before it is multiplied in.
            const double magnitude = 1099511627776d;
            const double reciprocal = 1 / magnitude;
            if (data.Length == 0)
                return 1.0;

            // find smaller values
            int smallCount = 0;
            double total = data[0];
            if (total == 0.0)
                return 0.0;
            for (int i = 1; i < data.Length; ++i)
            {
                if (data[i] < 0) throw new ArgumentException(StringResources.GetString("notAllPositiveOrZero"));
                if (data[i] == 0) return 0.0;
                total *= data[i];
                while (total < reciprocal)
                {
                    total *= magnitude;
                    ++smallCount;
                }
                while (total > magnitude)
                {
                    total *= reciprocal;
                    --smallCount;
                }
            }

            total = Math.Pow(total, 1.0 / data.Length);
            // 40·ln 2 again: undoes the 2^40 rescalings after the n-th root is taken.
            if (smallCount != 0)
                total *= Math.Exp(
                  -27.725887222397812 * smallCount / data.Length);
            return total;
        }

        /// <summary>
        /// Calculates the geometric mean value of the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The geometric mean.</returns>
        public static double GeometricMean(Vector data)
        {
            ArgumentCheck.NotNull(data, "data");
            // Uses the same 2^40 range-keeping scheme as the double[] overload.
            const double magnitude = 1099511627776d;
            const double reciprocal = 1 / magnitude;
            if (data.Length == 0)
                return 1.0;

            // find smaller values
            int smallCount = 0;
            double total = data[0];
            if (total == 0.0)
                return 0.0;
            for (int i = 1; i < data.Length; ++i)
            {
                if (data[i] < 0.0) throw new ArgumentException(StringResources.GetString("notAllPositiveOrZero"));
                if (data[i] == 0.0) return 0.0;
                total *= data[i];
                while (total < reciprocal)
                {
                    total *= magnitude;
                    ++smallCount;
                }
                while (total > magnitude)
                {
                    total *= reciprocal;
                    --smallCount;
                }
            }

            total = Math.Pow(total, 1.0 / data.Length);
            // 40·ln 2 again: undoes the 2^40 rescalings after the n-th root is taken.
            if (smallCount != 0)
                total *= Math.Exp(
                  -27.725887222397812 * smallCount / data.Length);
            return total;
        }

        /// <summary>
        /// Calculates the geometric mean value of the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The geometric mean.</returns>
        public static double GeometricMean(NumericalVariable data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.GetGeometricMean();
        }

        /// <summary>
        /// Calculates the harmonic mean value of the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The harmonic mean.</returns>
        public static double HarmonicMean(double[] data)
        {
            ArgumentCheck.NotNull(data, "data");

            // An empty input gives 1, as GeometricMean does.
            if (data.Length == 0)
                return 1.0;

            // A zero value makes its reciprocal infinite, so the result becomes n/∞ = 0.
            double total = 0;
            for (int i = 0; i < data.Length; ++i)
                total += 1 / data[i];

            return data.Length / total;
        }

        /// <summary>
        /// Calculates the harmonic mean value of the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The harmonic mean.</returns>
        public static double HarmonicMean(int[] data)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return 1.0;

            double total = 0;
            for (int i = 0; i < data.Length; ++i)
                total += 1.0 / data[i];

            return data.Length / total;
        }

        /// <summary>
        /// Calculates the harmonic mean value of the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The harmonic mean.</returns>
        public static double HarmonicMean(Vector data)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return 1.0;

            double total = 0;
            for (int i = 0; i < data.Length; ++i)
                total += 1 / data[i];

            return data.Length / total;
        }

        /// <summary>
        /// Calculates the harmonic mean value of the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The harmonic mean.</returns>
        public static double HarmonicMean(NumericalVariable data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.GetHarmonicMean();
        }

        /// <summary>
        /// Calculates the trimmed mean of the given percent.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="percent">The percentage to be trimmed.</param>
        /// <returns>The trimmed mean.</returns>
        public static double TrimmedMean(double[] data, double percent)
        {
            ArgumentCheck.NotNull(data, "data");
            // At or below 0 percent nothing is trimmed, and the plain mean is returned. At or
            // above 100 percent the median is returned.
            if (percent <= 0d)
                return Mean(data);

            if (percent >= 100d)
                return Median(data);

            // elementsToRemove actually holds the number of values kept, n·(1 - percent/100).
            // Example: n = 10 and percent = 20 keep 8 values.
            int elementsToRemove = (int)(data.Length * (1d - percent / 100d));

            // When so few values remain that the kept count truncates to 0, there is nothing to
            // average and NaN is returned.
            if (elementsToRemove == 0)
                return double.NaN;

            // The input is sorted on a copy so that the caller's array keeps its order.
            double[] sortedValues = (double[])data.Clone();
            Array.Sort(sortedValues);

            // Centres the kept block in the sorted data. Example: n = 10 with 8 kept starts at
            // index 1 and averages sorted[1..8], dropping one value at each end.
            int index = (sortedValues.Length - elementsToRemove) / 2;
            double sum = 0d;

            for (int i = 0; i < elementsToRemove; i++)
            {
                sum += sortedValues[index + i];
            }

            return sum / elementsToRemove;
        }

        /// <summary>
        /// Calculates the trimmed mean of the given percent.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="percent">The percentage to be trimmed.</param>
        /// <returns>The trimmed mean.</returns>
        public static double TrimmedMean(int[] data, double percent)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return double.NaN;

            if (percent <= 0d)
                return Mean(data);

            if (percent >= 100d)
                return Median(data);

            // Number of values kept, as in the double[] overload.
            int elementsToRemove = (int)(data.Length * (1d - percent / 100d));

            if (elementsToRemove == 0)
                return double.NaN;

            int[] sortedValues = (int[])data.Clone();
            Array.Sort(sortedValues);

            // Centres the kept block in the sorted copy.
            int index = (sortedValues.Length - elementsToRemove) / 2;
            double sum = 0d;

            for (int i = 0; i < elementsToRemove; i++)
            {
                sum += sortedValues[index + i];
            }

            return sum / elementsToRemove;
        }

        /// <summary>
        /// Calculates the trimmed mean of the given percent.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="percent">The percentage to be trimmed.</param>
        /// <returns>The trimmed mean.</returns>
        public static DateTime TrimmedMean(DateTime[] data, double percent)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return DateTime.MinValue;

            if (percent <= 0d)
                return Mean(data);

            // The number of values kept, as in the numeric overloads. There is no 100 percent
            // cutoff here.
            int elementsToRemove = (int)(data.Length * (1d - percent / 100d));

            DateTime[] sortedValues = (DateTime[])data.Clone();
            Array.Sort(sortedValues);

            int index = (sortedValues.Length - elementsToRemove) / 2;
            // Tick counts are summed as a long, and the average is truncated to a whole tick.
            long sum = 0L;

            for (int i = 0; i < elementsToRemove; i++)
            {
                sum += sortedValues[index + i].Ticks;
            }

            return new DateTime(sum / elementsToRemove);
        }

        /// <summary>
        /// Calculates the trimmed mean of the given percent.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="percent">The percentage to be trimmed.</param>
        /// <returns>The trimmed mean.</returns>
        public static double TrimmedMean(Vector data, double percent)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return double.NaN;

            if (percent <= 0d)
                return Mean(data);

            if (percent >= 100d)
                return Median(data);

            // Number of values kept. Example: n = 10 and percent = 20 keep 8.
            int elementsToRemove = (int)(data.Length * (1d - percent / 100d));

            if (elementsToRemove == 0)
                return double.NaN;

            double[] sortedValues = data.ToArray();
            Array.Sort(sortedValues);

            // Centres the kept block in the sorted copy.
            int index = (sortedValues.Length - elementsToRemove) / 2;
            double sum = 0d;

            for (int i = 0; i < elementsToRemove; i++)
            {
                sum += sortedValues[index + i];
            }

            return sum / elementsToRemove;
        }

        /// <summary>
        /// Calculates the trimmed mean of the given percent.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="percent">The percentage to be trimmed.</param>
        /// <returns>The trimmed mean.</returns>
        public static double TrimmedMean(NumericalVariable data, double percent)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.GetTrimmedMean(percent);
        }

        /// <summary>
        /// Calculates the value of the median.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The median.</returns>
        /// <remarks>
        /// <para>Note: This method uses a sorting algorithm to find the middle
        /// value in the sorted data. The original data is not changed.</para>
        /// </remarks>
        public static double Median(double[] data)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return double.NaN;

            // Sorting works on a clone, so the caller's array order is preserved.
            double[] sortedData = (double[])data.Clone();
            System.Array.Sort(sortedData);

            int middle = data.Length / 2;

            // An even length has two middle values, which are averaged. Example: {1, 2, 3, 4}
            // gives (2 + 3)/2 = 2.5.
            if ((data.Length & 1) == 0)
                return (sortedData[middle - 1] + sortedData[middle]) / 2;

            return sortedData[middle];
        }

        /// <summary>
        /// Calculates the value of the median.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The median.</returns>
        /// <remarks>
        /// <para>Note: This method uses a sorting algorithm to find the middle
        /// value in the sorted data. The original data is not changed.</para>
        /// </remarks>
        public static double Median(int[] data)
        {
            ArgumentCheck.NotNull(data, "data");

            // Unlike the double overloads, an empty int array gives 0 rather than NaN.
            if (data.Length == 0)
                return 0.0;

            int[] sortedData = (int[])data.Clone();
            System.Array.Sort(sortedData);

            int middle = data.Length / 2;

            if ((data.Length & 1) == 0)
                return 0.5 * (sortedData[middle - 1] + sortedData[middle]);

            return sortedData[middle];
        }

        /// <summary>
        /// Calculates the value of the median.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The median.</returns>
        /// <remarks>
        /// <para>Note: This method uses a sorting algorithm to find the middle
        /// value in the sorted data. The original data is not changed.</para>
        /// </remarks>
        public static double Median(Vector data)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return double.NaN;

            double[] sortedData = data.ToArray();
            System.Array.Sort(sortedData);

            int middle = data.Length / 2;

            // An even length averages the two middle values of the sorted copy.
            if ((data.Length & 1) == 0)
                return (sortedData[middle - 1] + sortedData[middle]) / 2;

            return sortedData[middle];
        }

        /// <summary>
        /// Calculates the value of the median.
        /// </summary>
        /// <param name="variable">The data.</param>
        /// <returns>The median.</returns>
        /// <remarks>
        /// <para>Note: If the variable is not sorted, this method uses a 
        /// sorting algorithm to find the middle value in the sorted data.
        /// The original data is not changed.</para>
        /// </remarks>
        public static double Median(NumericalVariable variable)
        {
            ArgumentCheck.NotNull(variable, "variable");
            return variable.Median;
        }

        #endregion

        #region Moments

        /// <summary>
        /// Calculates the sum of squares.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The the sum of squares.</returns>
        public static double SumOfSquares(IEnumerable<double> data)
        {
            ArgumentCheck.NotNull(data, "data");
            double total = 0;

            foreach (double value in data)
                total += value * value;

            return total;
        }

        /// <summary>
        /// Calculates the sum of squares.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The the sum of squares.</returns>
        public static double SumOfSquares(double[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            double total = 0;

            for (int i = 0; i < data.Length; i++)
                total += data[i] * data[i];

            return total;
        }

        /// <summary>
        /// Calculates the sum of squares.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The the sum of squares.</returns>
        public static double SumOfSquares(int[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            // Each value is widened to long before squaring, so squares up to about 4.6e18 do not
            // overflow int.
            long total = 0;

            for (int i = 0; i < data.Length; i++)
                total += (long)data[i] * data[i];

            return total;
        }

        /// <summary>
        /// Calculates the sum of squares.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The the sum of squares.</returns>
        public static double SumOfSquares(Vector data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.NormSquared();
        }

        /// <summary>
        /// Calculates the sum of squares.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The the sum of squares.</returns>
        public static double SumOfSquares(NumericalVariable data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.SumOfSquares;
        }

        /// <summary>
        /// Returns the population variance of the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The variance.</returns>
        public static double PopulationVariance(IEnumerable<double> data)
        {
            ArgumentCheck.NotNull(data, "data");

            // One-pass running update. m is the mean and s is the population variance of the
            // values seen so far. NaN values are skipped and do not count towards n.
            double m = double.NaN;
            double s = double.NaN;
            double oldS = double.NaN;
            double oldSum = 0;
            int n = 0;

            foreach (double value in data)
            {
                // NaN counts as a missing value: it neither shifts the mean nor increases n. A
                // sequence that is empty, or all NaN, returns NaN.
                if (Elementary.IsNaN(value))
                    continue;

                ++n;

                switch (n)
                {
                    // A single value has no spread. s is set to +Infinity as the marker for
                    // "undefined", and that is the result when only one non-NaN value exists.
                    case 1:
                        m = value;
                        s = double.PositiveInfinity;
                        break;
                    // With two values, (x2 - x1)(x2 - m)/2 equals (x2 - x1)²/4. Example: 1 and 3
                    // give m = 2 and s = 0.5·2·1 = 1.
                    case 2:
                        m = 0.5 * (value + oldSum);
                        s = 0.5 * (value - oldSum) * (value - m);
                        break;
                    // Update with f = 1/n: the new mean is m' = m + f(x - m), and the new variance
                    // is s' = f(x - m_old)(x - m') + (1 - f)s. Example: adding 5 to {1, 3} gives m
                    // = 3 and s = (1/3)·3·2 + (2/3)·1 = 8/3, the population variance of {1, 3, 5}.
                    default:
                        double f = 1.0 / n;
                        m = f * value + (1.0 - f) * oldSum;
                        s = f * (value - oldSum) * (value - m)
                          + (1.0 - f) * oldS;
                        break;
                }

                // oldSum holds the previous running mean despite its name. It must be updated
                // after s, because the s update needs the old mean.
                oldSum = m;
                oldS = s;
            }

            return s; // this is the population variance
        }

        /// <summary>
        /// Returns the population variance of the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The variance.</returns>
        public static double PopulationVariance(double[] data)
        {
            ArgumentCheck.NotNull(data, "data");

            // An empty array returns NaN, and a single element returns +Infinity, before the loop
            // runs. This matches the n = 1 marker used inside the loop.
            if (data.Length == 0)
                return double.NaN;

            if (data.Length == 1)
                return double.PositiveInfinity;

            // Same running mean/variance recurrence as the IEnumerable overload. NaN elements are
            // skipped, so n can be smaller than the array length.
            double m = double.NaN;
            double s = double.NaN;
            double oldS = double.NaN;
            double oldSum = 0;
            int n = 0;

            for (int i = 0; i < data.Length; ++i)
            {
                double value = data[i];
                if (Elementary.IsNaN(value))
                    continue;

                ++n;

                switch (n)
                {
                    case 1:
                        m = value;
                        s = double.PositiveInfinity;
                        break;
                    case 2:
                        m = 0.5 * (value + oldSum);
                        s = 0.5 * (value - oldSum) * (value - m);
                        break;
                    default:
                        double f = 1.0 / n;
                        m = f * value + (1.0 - f) * oldSum;
                        s = f * (value - oldSum) * (value - m)
                          + (1.0 - f) * oldS;
                        break;
                }

                oldSum = m;
                oldS = s;
            }

            return s; // this is the population variance
        }

        /// <summary>
        /// Returns the population variance of the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The variance.</returns>
        public static double PopulationVariance(int[] data)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return double.NaN;

            if (data.Length == 1)
                return double.PositiveInfinity;

            // Same recurrence as for doubles. int values are never NaN, so here n always equals
            // the array length.
            double m = double.NaN;
            double s = double.NaN;
            double oldS = double.NaN;
            double oldSum = 0;
            int n = 0;

            for (int i = 0; i < data.Length; ++i)
            {
                double value = data[i];
                if (Elementary.IsNaN(value))
                    continue;

                ++n;

                switch (n)
                {
                    case 1:
                        m = value;
                        s = double.PositiveInfinity;
                        break;
                    case 2:
                        m = 0.5 * (value + oldSum);
                        s = 0.5 * (value - oldSum) * (value - m);
                        break;
                    default:
                        double f = 1.0 / n;
                        m = f * value + (1.0 - f) * oldSum;
                        s = f * (value - oldSum) * (value - m)
                          + (1.0 - f) * oldS;
                        break;
                }

                oldSum = m;
                oldS = s;
            }

            return s; // this is the population variance
        }

        /// <summary>
        /// Returns the population variance of the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The variance.</returns>
        public static double PopulationVariance(Vector data)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return double.NaN;

            if (data.Length == 1)
                return double.PositiveInfinity;

            // Same recurrence, reading elements through GetValue.
            double m = double.NaN;
            double s = double.NaN;
            double oldS = double.NaN;
            double oldSum = 0;
            int n = 0;

            for (int i = 0; i < data.Length; ++i)
            {
                double value = data.GetValue(i);
                if (Elementary.IsNaN(value))
                    continue;

                ++n;

                switch (n)
                {
                    case 1:
                        m = value;
                        s = double.PositiveInfinity;
                        break;
                    case 2:
                        m = 0.5 * (value + oldSum);
                        s = 0.5 * (value - oldSum) * (value - m);
                        break;
                    default:
                        double f = 1.0 / n;
                        m = f * value + (1.0 - f) * oldSum;
                        s = f * (value - oldSum) * (value - m)
                          + (1.0 - f) * oldS;
                        break;
                }

                oldSum = m;
                oldS = s;
            }

            return s; // this is the population variance
        }

        /// <summary>
        /// Calculates the population variance of the variable values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The population variance.</returns>
        public static double PopulationVariance(NumericalVariable data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.PopulationVariance;
        }

        /// <summary>
        /// Calculates the population standard deviation of the values in
        /// <c>data</c>.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The standard deviation.</returns>
        /// <remarks>
        /// <para>
        /// The population standard deviation of the sample with n elements is
        /// calculated as
        /// </para>
        /// <para>
        /// <m>
        /// s = \sqrt{\frac{1}{n}\sum_{i = 0}^{n}(x_i - \bar x)^2}
        /// </m>
        /// </para>
        /// </remarks>
        public static double PopulationStandardDeviation(
          IEnumerable<double> data)
        {
            ArgumentCheck.NotNull(data, "data");
            return Math.Sqrt(PopulationVariance(data));
        }

        /// <summary>
        /// Calculates the population standard deviation of the values in
        /// <c>data</c>.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The standard deviation.</returns>
        /// <remarks>
        /// <para>
        /// The population standard deviation of the sample with n elements is
        /// calculated as
        /// </para>
        /// <para>
        /// <m>
        /// s = \sqrt{\frac{1}{n}\sum_{i = 0}^{n}(x_i - \bar x)^2}
        /// </m>
        /// </para>
        /// </remarks>
        public static double PopulationStandardDeviation(double[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            return Math.Sqrt(PopulationVariance(data));
        }

        /// <summary>
        /// Calculates the population standard deviation of the values in
        /// <c>data</c>.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The standard deviation.</returns>
        /// <remarks>
        /// <para>
        /// The population standard deviation of the sample with n elements is
        /// calculated as
        /// </para>
        /// <para>
        /// <m>
        /// s = \sqrt{\frac{1}{n}\sum_{i = 0}^{n}(x_i - \bar x)^2}
        /// </m>
        /// </para>
        /// </remarks>
        public static double PopulationStandardDeviation(int[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            return Math.Sqrt(PopulationVariance(data));
        }

        /// <summary>
        /// Calculates the population standard deviation of the values in
        /// <c>data</c>.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The standard deviation.</returns>
        /// <remarks>
        /// <para>
        /// The population standard deviation of the sample with n elements is
        /// calculated as
        /// </para>
        /// <para>
        /// <m>
        /// s = \sqrt{\frac{1}{n}\sum_{i = 0}^{n}(x_i - \bar x)^2}
        /// </m>
        /// </para>
        /// </remarks>
        public static TimeSpan PopulationStandardDeviation(DateTime[] data)
        {
            ArgumentCheck.NotNull(data, "data");

            double sum = 0;
            double sumOfSquares = 0;
            for (int i = 0; i < data.Length; i++)
            {
                double value = data[i].Ticks;
                sum += value;
                sumOfSquares += value * value;
            }
            // Ticks are summed as doubles: squaring tick counts as longs would overflow. Uses Σx²
            // - (Σx)²/n, divided by n for the population value.
            return new TimeSpan((long)Math.Sqrt((sumOfSquares - sum * sum / data.Length) / data.Length));
        }

        /// <summary>
        /// Calculates the population standard deviation of the values in
        /// <c>data</c>.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The standard deviation.</returns>
        /// <remarks>
        /// <para>
        /// The population standard deviation of the sample with n elements is
        /// calculated as
        /// </para>
        /// <para>
        /// <m>
        /// s = \sqrt{\frac{1}{n}\sum_{i = 0}^{n}(x_i - \bar x)^2}
        /// </m>
        /// </para>
        /// </remarks>
        public static double PopulationStandardDeviation(Vector data)
        {
            ArgumentCheck.NotNull(data, "data");
            return Math.Sqrt(PopulationVariance(data));
        }

        /// <summary>
        /// Calculates the population standard deviation of the values in
        /// <c>data</c>.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The standard deviation.</returns>
        /// <remarks>
        /// <para>
        /// The population standard deviation of the sample with n elements is
        /// calculated as
        /// </para>
        /// <para>
        /// <m>
        /// s = \sqrt{\frac{1}{n}\sum_{i = 0}^{n}(x_i - \bar x)^2}
        /// </m>
        /// </para>
        /// </remarks>
        public static double PopulationStandardDeviation(NumericalVariable data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.PopulationStandardDeviation;
        }

        /// <summary>
        /// Calculates the population standard deviation of the values in
        /// <c>data</c>.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The standard deviation.</returns>
        /// <remarks>
        /// <para>
        /// The population standard deviation of the sample with n elements is
        /// calculated as
        /// </para>
        /// <para>
        /// <m>
        /// s = \sqrt{\frac{1}{n}\sum_{i = 0}^{n}(x_i - \bar x)^2}
        /// </m>
        /// </para>
        /// </remarks>
        public static TimeSpan PopulationStandardDeviation(DateTimeVariable data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.PopulationStandardDeviation;
        }

        /// <summary>
        /// Calculates the estimated variance of the sample.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The variance.</returns>
        /// <remarks>
        /// <para>
        /// <m>
        /// \hat{\sigma}^2 = \frac{1}{n-1} \sum_{i=1}^n (x_i-\bar x)^2
        /// </m>
        /// </para>
        /// </remarks>
        public static double Variance(IEnumerable<double> data)
        {
            ArgumentCheck.NotNull(data, "data");

            // Same running recurrence as PopulationVariance. The last step converts the population
            // value to the sample estimate.
            double m = double.NaN;
            double s = double.NaN;
            double oldS = double.NaN;
            double oldSum = 0;
            int n = 0;

            foreach (double value in data)
            {
                if (Elementary.IsNaN(value))
                    continue;

                ++n;

                switch (n)
                {
                    case 1:
                        m = value;
                        s = double.PositiveInfinity;
                        break;
                    case 2:
                        m = 0.5 * (value + oldSum);
                        s = 0.5 * (value - oldSum) * (value - m);
                        break;
                    default:
                        double f = 1.0 / n;
                        m = f * value + (1.0 - f) * oldSum;
                        s = f * (value - oldSum) * (value - m)
                          + (1.0 - f) * oldS;
                        break;
                }

                oldSum = m;
                oldS = s;
            }

            // Math.Max clamps a tiny negative result caused by round-off to zero. The factor n/(n
            // - 1) turns the population variance into the sample variance. Example: {1, 3, 5}
            // gives 8/3 · 3/2 = 4. With one value, n = 1, so this is Infinity·1/0.
            return Math.Max(s, 0d) * n / (n - 1);
        }

        /// <summary>
        /// Calculates the estimated variance of the sample.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The variance.</returns>
        /// <remarks>
        /// <para>
        /// <m>
        /// \hat{\sigma}^2 = \frac{1}{n-1} \sum_{i=1}^n (x_i-\bar x)^2
        /// </m>
        /// </para>
        /// </remarks>
        public static double Variance(double[] data)
        {
            ArgumentCheck.NotNull(data, "data");

            // Empty returns NaN and one element returns +Infinity, matching the markers used by
            // the matrix row and column overloads.
            if (data.Length == 0)
                return double.NaN;

            if (data.Length == 1)
                return double.PositiveInfinity;

            double m = double.NaN;
            double s = double.NaN;
            double oldS = double.NaN;
            double oldSum = 0;
            int n = 0;

            for (int i = 0; i < data.Length; ++i)
            {
                double value = data[i];
                if (Elementary.IsNaN(value))
                    continue;

                ++n;

                switch (n)
                {
                    case 1:
                        m = value;
                        s = double.PositiveInfinity;
                        break;
                    case 2:
                        m = 0.5 * (value + oldSum);
                        s = 0.5 * (value - oldSum) * (value - m);
                        break;
                    default:
                        double f = 1.0 / n;
                        m = f * value + (1.0 - f) * oldSum;
                        s = f * (value - oldSum) * (value - m)
                          + (1.0 - f) * oldS;
                        break;
                }

                oldSum = m;
                oldS = s;
            }

            // Clamp round-off negatives, then rescale by n/(n - 1). Example: {1, 3, 5} gives 4.
            return Math.Max(s, 0d) * n / (n - 1);
        }

        /// <summary>
        /// Calculates the estimated variance of the sample.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The variance.</returns>
        /// <remarks>
        /// <para>
        /// <m>
        /// \hat{\sigma}^2 = \frac{1}{n-1} \sum_{i=1}^n (x_i-\bar x)^2
        /// </m>
        /// </para>
        /// </remarks>
        public static double Variance(int[] data)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return double.NaN;

            if (data.Length == 1)
                return double.PositiveInfinity;

            double m = double.NaN;
            double s = double.NaN;
            double oldS = double.NaN;
            double oldSum = 0;
            int n = 0;

            for (int i = 0; i < data.Length; ++i)
            {
                double value = data[i];
                if (Elementary.IsNaN(value))
                    continue;

                ++n;

                switch (n)
                {
                    case 1:
                        m = value;
                        s = double.PositiveInfinity;
                        break;
                    case 2:
                        m = 0.5 * (value + oldSum);
                        s = 0.5 * (value - oldSum) * (value - m);
                        break;
                    default:
                        double f = 1.0 / n;
                        m = f * value + (1.0 - f) * oldSum;
                        s = f * (value - oldSum) * (value - m)
                          + (1.0 - f) * oldS;
                        break;
                }

                oldSum = m;
                oldS = s;
            }

            // Clamp round-off negatives, then rescale by n/(n - 1).
            return Math.Max(s, 0d) * n / (n - 1);
        }

        /// <summary>
        /// Calculates the estimated variance of the sample.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The variance.</returns>
        /// <remarks>
        /// <para>
        /// <m>
        /// \hat{\sigma}^2 = \frac{1}{n-1} \sum_{i=1}^n (x_i-\bar x)^2
        /// </m>
        /// </para>
        /// </remarks>
        public static double Variance(Vector data)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return double.NaN;

            if (data.Length == 1)
                return double.PositiveInfinity;

            double m = double.NaN;
            double s = double.NaN;
            double oldS = double.NaN;
            double oldSum = 0;
            int n = 0;

            for (int i = 0; i < data.Length; ++i)
            {
                double value = data.GetValue(i);
                if (Elementary.IsNaN(value))
                    continue;

                ++n;

                switch (n)
                {
                    case 1:
                        m = value;
                        s = double.PositiveInfinity;
                        break;
                    case 2:
                        m = 0.5 * (value + oldSum);
                        s = 0.5 * (value - oldSum) * (value - m);
                        break;
                    default:
                        double f = 1.0 / n;
                        m = f * value + (1.0 - f) * oldSum;
                        s = f * (value - oldSum) * (value - m)
                          + (1.0 - f) * oldS;
                        break;
                }

                oldSum = m;
                oldS = s;
            }

            // Clamp round-off negatives, then rescale by n/(n - 1).
            return Math.Max(s, 0d) * n / (n - 1);
        }

        /// <summary>
        /// Calculates the variance of the variable values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The variance.</returns>
        public static double Variance(NumericalVariable data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.Variance;
        }

        /// <summary>
        /// Calculates the variances along each row of a matrix.
        /// </summary>
        /// <param name="data">A matrix.</param>
        /// <returns>A vector with the variances contained in each matrix row.</returns>
        /// <exception cref="ArgumentNullException"><paramref name="data"/> is <see langword="null"/>.</exception>
        public static DenseVector RowVariances(Matrix data)
        {
            ArgumentCheck.NotNull(data, "data");
            // The empty and single-column cases give the same NaN and +Infinity markers as
            // Variance, for every row at once.
            if (data.ColumnCount == 0)
                return new ConstantVector(data.RowCount, double.NaN).ToDenseVector();

            if (data.ColumnCount == 1)
                return new ConstantVector(data.RowCount, double.PositiveInfinity).ToDenseVector();

            DenseVector result = Vector.Create(data.RowCount);
            int i = 0;
            foreach (Vector row in data.Rows)
            {
                result[i++] = Stats.Variance(row);
            }
            return result;
        }

        /// <summary>
        /// Calculates the variances along each column of a matrix.
        /// </summary>
        /// <param name="data">A matrix.</param>
        /// <returns>A vector with the variances contained in each matrix column.</returns>
        /// <exception cref="ArgumentNullException"><paramref name="data"/> is <see langword="null"/>.</exception>
        public static DenseVector ColumnVariances(Matrix data)
        {
            ArgumentCheck.NotNull(data, "data");
            // With one observation per column, every column variance is the +Infinity marker.
            if (data.RowCount == 0)
                return new ConstantVector(data.ColumnCount, double.NaN).ToDenseVector();

            if (data.RowCount == 1)
                return new ConstantVector(data.ColumnCount, double.PositiveInfinity).ToDenseVector();

            DenseVector result = Vector.Create(data.ColumnCount);
            int i = 0;
            foreach (Vector column in data.Columns)
            {
                result[i++] = Stats.Variance(column);
            }
            return result;
        }

        /// <summary>
        /// Calculates the estimated (corrected) standard deviation of the
        /// sample based on the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The estimated standard deviation.</returns>
        /// <remarks>
        /// <para>
        /// The standard deviation is defined as
        /// </para>
        /// <para>
        /// <m>
        /// \hat s = \sqrt{\frac 1 {n-1} \sum (x-\bar x)^2}
        /// </m>
        /// </para>
        /// </remarks>
        public static double StandardDeviation(IEnumerable<double> data)
        {
            ArgumentCheck.NotNull(data, "data");
            return Math.Sqrt(Variance(data));
        }

        /// <summary>
        /// Calculates the estimated (corrected) standard deviation of the
        /// sample based on the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The estimated standard deviation.</returns>
        /// <remarks>
        /// <para>
        /// The standard deviation is defined as
        /// </para>
        /// <para>
        /// <m>
        /// \hat s = \sqrt{\frac 1 {n-1} \sum (x-\bar x)^2}
        /// </m>
        /// </para>
        /// </remarks>
        public static double StandardDeviation(double[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            return Math.Sqrt(Variance(data));
        }

        /// <summary>
        /// Calculates the estimated (corrected) standard deviation of the
        /// sample based on the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The estimated standard deviation.</returns>
        /// <remarks>
        /// <para>
        /// The standard deviation is defined as
        /// </para>
        /// <para>
        /// <m>
        /// \hat s = \sqrt{\frac 1 {n-1} \sum (x-\bar x)^2}
        /// </m>
        /// </para>
        /// </remarks>
        public static double StandardDeviation(int[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            return Math.Sqrt(Variance(data));
        }

        /// <summary>
        /// Calculates the standard deviation of the data values.
        /// </summary>
        /// <param name="data">The data to process.</param>
        /// <returns>The standard deviation of the values in <c>data</c>.</returns>
        public static TimeSpan StandardDeviation(DateTime[] data)
        {
            ArgumentCheck.NotNull(data, "data");

            double sum = 0;
            double sumOfSquares = 0;
            for (int i = 0; i < data.Length; i++)
            {
                double value = data[i].Ticks;
                sum += value;
                sumOfSquares += value * value;
            }
            // Same tick-based shortcut formula, but divided by n - 1 for the sample estimate.
            return new TimeSpan((long)Math.Sqrt((sumOfSquares - sum * sum / data.Length) / (data.Length - 1)));
        }

        /// <summary>
        /// Calculates the estimated (corrected) standard deviation of the
        /// sample based on the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The estimated standard deviation.</returns>
        /// <remarks>
        /// <para>
        /// The standard deviation is defined as
        /// </para>
        /// <para>
        /// <m>
        /// \hat s = \sqrt{\frac 1 {n-1} \sum (x-\bar x)^2}
        /// </m>
        /// </para>
        /// </remarks>
        public static double StandardDeviation(Vector data)
        {
            ArgumentCheck.NotNull(data, "data");
            return Math.Sqrt(Variance(data));
        }

        /// <summary>
        /// Calculates the estimated (corrected) standard deviation of the
        /// sample based on the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The estimated standard deviation.</returns>
        /// <remarks>
        /// <para>
        /// The standard deviation is defined as
        /// </para>
        /// <para>
        /// <m>
        /// \hat s = \sqrt{\frac 1 {n-1} \sum (x-\bar x)^2}
        /// </m>
        /// </para>
        /// </remarks>
        public static double StandardDeviation(NumericalVariable data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.StandardDeviation;
        }

        /// <summary>
        /// Calculates the estimated (corrected) standard deviation of the
        /// sample based on the values in the data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The estimated standard deviation.</returns>
        /// <remarks>
        /// <para>
        /// The standard deviation is defined as
        /// </para>
        /// <para>
        /// <m>
        /// \hat s = \sqrt{\frac 1 {n-1} \sum (x-\bar x)^2}
        /// </m>
        /// </para>
        /// </remarks>
        public static TimeSpan StandardDeviation(DateTimeVariable data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.StandardDeviation;
        }

        /// <summary>
        /// Calculates the standard deviations along each row of a matrix.
        /// </summary>
        /// <param name="data">A matrix.</param>
        /// <returns>A vector with the standard deviations contained in each matrix row.</returns>
        /// <exception cref="ArgumentNullException"><paramref name="data"/> is <see langword="null"/>.</exception>
        public static DenseVector RowStandardDeviations(Matrix data)
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.ColumnCount == 0)
                return new ConstantVector(data.RowCount, double.NaN).ToDenseVector();

            if (data.ColumnCount == 1)
                return new ConstantVector(data.RowCount, double.PositiveInfinity).ToDenseVector();

            DenseVector result = Vector.Create(data.RowCount);
            int i = 0;
            foreach (Vector row in data.Rows)
            {
                result[i++] = Stats.StandardDeviation(row);
            }
            return result;
        }

        /// <summary>
        /// Calculates the standard deviations along each column of a matrix.
        /// </summary>
        /// <param name="data">A matrix.</param>
        /// <returns>A vector with the standard deviations contained in each matrix column.</returns>
        /// <exception cref="ArgumentNullException"><paramref name="data"/> is <see langword="null"/>.</exception>
        public static DenseVector ColumnStandardDeviations(Matrix data)
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.RowCount == 0)
                return new ConstantVector(data.ColumnCount, double.NaN).ToDenseVector();

            if (data.RowCount == 1)
                return new ConstantVector(data.ColumnCount, double.PositiveInfinity).ToDenseVector();

            DenseVector result = Vector.Create(data.ColumnCount);
            int i = 0;
            foreach (Vector column in data.Columns)
            {
                result[i++] = Stats.StandardDeviation(column);
            }
            return result;
        }

        /// <summary>
        /// Returns the root mean square of the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The root mean square.</returns>
        public static double RootMeanSquare(double[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.Length == 0)
                return 0d;
            return Math.Sqrt(SumOfSquares(data) / data.Length);
        }

        /// <summary>
        /// Returns the root mean square of the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The root mean square.</returns>
        public static double RootMeanSquare(int[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.Length == 0)
                return 0d;
            return Math.Sqrt(SumOfSquares(data) / data.Length);
        }

        /// <summary>
        /// Returns the root mean square of the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The root mean square.</returns>
        public static TimeSpan RootMeanSquare(DateTime[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.Length == 0)
                return TimeSpan.Zero;

            double Σsquare = 0;
            for (int i = 0; i < data.Length; i++)
            {
                double value = data[i].Ticks;
                Σsquare += value * value;
            }

            // Squares of tick counts exceed the long range, so the sum is kept as a double.
            return new TimeSpan((long)Math.Sqrt(Σsquare / data.Length));
        }

        /// <summary>
        /// Returns the root mean square of the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The root mean square.</returns>
        public static double RootMeanSquare(Vector data)
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.Length == 0)
                return 0d;
            return Math.Sqrt(SumOfSquares(data) / data.Length);
        }

        /// <summary>
        /// Returns the root mean square of the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The root mean square.</returns>
        public static double RootMeanSquare(NumericalVariable data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.RootMeanSquare;
        }

        #endregion

        #region Extremes

        /// <summary>
        /// Calculates the maximum of the given values using the given comparer.
        /// </summary>
        /// <typeparam name="T">The type of the elements to compare.</typeparam>
        /// <param name="data">The data.</param>
        /// <param name="comparer">The comparer for the comparison of data
        /// items.</param>
        /// <returns>The maximum item.</returns>
        public static T Max<T>(IList<T> data, IComparer<T> comparer)
        {
            ArgumentCheck.NotNull(data, "data");
            // An empty list returns default(T), for example null or 0, instead of throwing.
            if (data.Count == 0)
                return default(T);

            T maximum = data[0];

            for (int i = 1; i < data.Count; ++i)
            {
                // Only a strictly greater item replaces the maximum, so the first of several equal
                // maxima is kept.
                if (comparer.Compare(data[i], maximum) > 0)
                    maximum = data[i];
            }

            return maximum;
        }

        /// <summary>
        /// Calculates the maximum of the given values using the given comparer.
        /// </summary>
        /// <typeparam name="T">The type of the elements to compare.</typeparam>
        /// <param name="data">The data.</param>
        /// <returns>The maximum item.</returns>
        public static T Max<T>(IList<T> data) where T : IComparable<T>
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.Count == 0)
                return default(T);

            T maximum = data[0];

            for (int i = 1; i < data.Count; ++i)
            {
                T value = data[i];

                if (maximum.CompareTo(value) < 0)
                    maximum = data[i];
            }

            return maximum;
        }

        /// <summary>
        /// Calculates the maximum of the given values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The maximum.</returns>
        public static double Max(double[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.Length == 0)
                return double.NaN;

            double maximum = data[0];

            for (int i = 1; i < data.Length; ++i)
            {
                if (data[i] > maximum)
                    maximum = data[i];
            }

            return maximum;
        }

        /// <summary>
        /// Calculates the maximum of the given values. The time required for
        /// this is proportional to the length of the data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The maximum.</returns>
        public static int Max(int[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.Length == 0)
                return 0;

            int maximum = data[0];

            for (int i = 1; i < data.Length; ++i)
            {
                if (data[i] > maximum)
                    maximum = data[i];
            }

            return maximum;
        }

        /// <summary>
        /// Calculates the maximum of the given values. The time required for
        /// this is proportional to the length of the data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The maximum.</returns>
        public static DateTime Max(DateTime[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            // Dates have no "missing" value, so an empty array is reported through ThrowHelper.ThrowInvalidOperation instead of
            // returning a marker.
            if (data.Length == 0)
                ThrowHelper.ThrowInvalidOperation();

            DateTime maximum = data[0];

            for (int i = 1; i < data.Length; ++i)
            {
                if (data[i] > maximum)
                    maximum = data[i];
            }

            return maximum;
        }

        /// <summary>
        /// Calculates the maximum of the given values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The maximum.</returns>
        public static double Max(Vector data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.Max();
        }

        /// <summary>
        /// Calculates the maximum of the given values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The maximum.</returns>
        public static double Max(NumericalVariable data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.Maximum;
        }

        /// <summary>
        /// Calculates the minimum of the given values using the given comparer.
        /// </summary>
        /// <typeparam name="T">The type of the elements to compare.</typeparam>
        /// <param name="data">The data.</param>
        /// <param name="comparer">The comparer for the comparison of data items.</param>
        /// <returns>The minimum item.</returns>
        public static T Min<T>(IList<T> data, IComparer<T> comparer)
        {
            ArgumentCheck.NotNull(data, "data");
            // An empty list returns default(T). Only a strictly smaller item replaces the minimum,
            // so the first of several equal minima wins.
            if (data.Count == 0)
                return default(T);

            T minimum = data[0];

            for (int i = 1; i < data.Count; ++i)
            {
                if (comparer.Compare(data[i], minimum) < 0)
                    minimum = data[i];
            }

            return minimum;
        }

        /// <summary>
        /// Calculates the minimum of the given values using the given comparer.
        /// </summary>
        /// <typeparam name="T">The type of the elements to compare.</typeparam>
        /// <param name="data">The data.</param>
        /// <returns>The minimum item.</returns>
        public static T Min<T>(IList<T> data) where T : IComparable<T>
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.Count == 0)
                return default(T);

            T minimum = data[0];

            for (int i = 1; i < data.Count; ++i)
            {
                T value = data[i];

                if (minimum.CompareTo(value) > 0)
                    minimum = data[i];
            }

            return minimum;
        }

        /// <summary>
        /// Calculates the minimum of the given values. The time required for
        /// this is proportional to the length of the data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The minimum.</returns>
        public static double Min(double[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.Length == 0)
                return double.NaN;

            double minimum = data[0];

            for (int i = 1; i < data.Length; ++i)
            {
                if (data[i] < minimum)
                    minimum = data[i];
            }

            return minimum;
        }

        /// <summary>
        /// Calculates the minimum of the given values. The time required for
        /// this is proportional to the length of the data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The minimum.</returns>
        public static int Min(int[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.Length == 0)
                return 0;

            int minimum = data[0];

            for (int i = 1; i < data.Length; ++i)
            {
                if (data[i] < minimum)
                    minimum = data[i];
            }

            return minimum;
        }

        /// <summary>
        /// Calculates the minimum of the given values. The time required for
        /// this is proportional to the length of the data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The minimum.</returns>
        public static DateTime Min(DateTime[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.Length == 0)
                ThrowHelper.ThrowInvalidOperation();

            DateTime minimum = data[0];

            for (int i = 1; i < data.Length; ++i)
            {
                if (data[i] < minimum)
                    minimum = data[i];
            }

            return minimum;
        }

        /// <summary>
        /// Calculates the minimum of the given values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The minimum.</returns>
        public static double Min(Vector data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.Min();
        }

        /// <summary>
        /// Calculates the minimum of the given values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The minimum.</returns>
        public static double Min(NumericalVariable data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.Minimum;
        }

        /// <summary>
        /// Finds the maximum and minimum item of the given data with respect
        /// to the specified comparer.
        /// </summary>
        /// <typeparam name="T">The type of the elements to compare.</typeparam>
        /// <param name="data">The data.</param>
        /// <param name="comparer">The comparer.</param>
        /// <returns>An array of length 2. The first element is the minimum,
        /// the second the maximum item.</returns>
        public static T[] MinMax<T>(IList<T> data, IComparer<T> comparer)
        {
            ArgumentCheck.NotNull(data, "data");
            // An empty list gives a pair of default(T) values.
            if (data.Count == 0)
                return new T[2] { default(T), default(T) };

            T maximum = data[0];
            T minimum = data[0];

            for (int i = 1; i < data.Count; ++i)
            {
                // A value that becomes the new maximum cannot also be below the minimum, so the
                // else skips the second comparison.
                if (comparer.Compare(data[i], maximum) > 0) maximum = data[i];
                else if (comparer.Compare(data[i], minimum) < 0) minimum = data[i];
            }

            return new T[2] { minimum, maximum };
        }

        /// <summary>
        /// Calculates the minimum and maximum of the given values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>An array of length 2 where the first element is the
        /// minimum, and the second element is the maximum of the given
        /// values.</returns>
        public static double[] MinMax(double[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.Length == 0)
                return new double[2] { double.NaN, double.NaN };

            double minimum = data[0];
            double maximum = minimum;

            for (int i = 1; i < data.Length; ++i)
            {
                if (data[i] > minimum) minimum = data[i];
                if (data[i] < maximum) maximum = data[i];
            }

            return new double[2] { maximum, minimum };
        }

        /// <summary>
        /// Calculates the minimum and maximum of the given values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>An array of length 2 where the first element is the minimum, 
        /// and the second element is the maximum of the given values.</returns>
        public static int[] MinMax(int[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.Length == 0)
                return new int[2] { int.MaxValue, int.MinValue };

            int minimum = data[0];
            int maximum = minimum;

            for (int i = 1; i < data.Length; ++i)
            {
                if (data[i] > minimum) minimum = data[i];
                if (data[i] < maximum) maximum = data[i];
            }

            return new int[2] { maximum, minimum };
        }

        /// <summary>
        /// Calculates the minimum and maximum of the given values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>An array of length 2 where the first element is the
        /// minimum, and the second element is the maximum of the given
        /// values.</returns>
        public static DateTime[] MinMax(DateTime[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.Length == 0)
                return new DateTime[2] { DateTime.MaxValue, DateTime.MinValue };

            DateTime minimum = data[0];
            DateTime maximum = minimum;

            for (int i = 1; i < data.Length; ++i)
            {
                if (data[i] > minimum) minimum = data[i];
                if (data[i] < maximum) maximum = data[i];
            }

            return new DateTime[2] { maximum, minimum };
        }

        /// <summary>
        /// Calculates the minimum and maximum of the given values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>An array of length 2 where the first element is the
        /// minimum, and the second element is the maximum of the given
        /// values.</returns>
        public static double[] MinMax(Vector data)
        {
            ArgumentCheck.NotNull(data, "data");
            return new double[2] { data.Min(), data.Max() };
        }

        /// <summary>
        /// Calculates the minimum and maximum of the given values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>An array of length 2 where the first element is the
        /// minimum, and the second element is the maximum of the given
        /// values.</returns>
        public static double[] MinMax(NumericalVariable data)
        {
            ArgumentCheck.NotNull(data, "data");
            return new double[2] { data.Minimum, data.Maximum };
        }

        /// <summary>
        /// Calculates the range of the given values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The range (maximum - minimum) of the values in
        /// <c>data</c>.</returns>
        public static double Range(double[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.Length == 0)
                return 0d;

            double[] result = MinMax(data);
            return result[1] - result[0];
        }

        /// <summary>
        /// Calculates the range of the given values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The range (maximum - minimum) of the values in
        /// <c>data</c>.</returns>
        public static int Range(int[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.Length == 0)
                return 0;

            int[] result = MinMax(data);
            return result[1] - result[0];
        }

        /// <summary>
        /// Calculates the range of the given values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The range (maximum - minimum) of the values in
        /// <c>data</c>.</returns>
        public static TimeSpan Range(DateTime[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.Length == 0)
                return TimeSpan.Zero;

            DateTime[] result = MinMax(data);
            return result[1] - result[0];
        }

        /// <summary>
        /// Calculates the range of the given values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The range (maximum - minimum) of the values in
        /// <c>data</c>.</returns>
        public static double Range(Vector data)
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.Length == 0)
                return 0d;

            double[] result = MinMax(data);
            return result[1] - result[0];
        }

        /// <summary>
        /// Calculates the range of the given values.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The range (maximum - minimum) of the values in
        /// <c>data</c>.</returns>
        public static double Range(NumericalVariable data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.Range;
        }

        /// <summary>
        /// Calculates the Inter Quartile Range of the points in the given data set.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The Inter Quartile Range of the points.</returns>
        public static double InterQuartileRange(double[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.Length == 0)
                return 0d;

            // Delegates to Percentiles with 25 and 75, so interpolation follows the same (n + 1)
            // rule.
            double[] result = Percentiles(data, quartilePercents);
            return result[1] - result[0];
        }

        /// <summary>
        /// Calculates the Inter Quartile Range of the points in the given data set.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The Inter Quartile Range of the points.</returns>
        public static double InterQuartileRange(int[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.Length == 0)
                return 0d;

            double[] quartiles = new double[quartilePercents.Length];
            data = (int[])data.Clone();
            Array.Sort(data);

            int n = data.Length;
            for (int i = 0; i < quartilePercents.Length; ++i)
            {
                int percent = quartilePercents[i];

                // Percentile position on a 1-based scale of n + 1 steps, as in Percentile.
                // Example: n = 7 and 25 percent give 2.0, which is exactly the second sorted
                // value.
                double rank = percent * (n + 1) / 100.0;
                int index = (int)rank;
                rank -= index;

                // A position below the first value clamps to the minimum, and one at or beyond n
                // clamps to the maximum.
                if (index == 0)
                    quartiles[i] = data[0];
                else if (index >= n)
                    quartiles[i] = data[data.Length - 1];
                else
                    quartiles[i] = data[index - 1] + rank * (data[index] - data[index - 1]);
            }

            return quartiles[1] - quartiles[0];
        }

        /// <summary>
        /// Calculates the Inter Quartile Range of the points in the given data set.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The Inter Quartile Range of the points.</returns>
        public static TimeSpan InterQuartileRange(DateTime[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.Length == 0)
                return TimeSpan.Zero;

            DateTime[] sortedData = (DateTime[])data.Clone();
            Array.Sort(sortedData);

            // Quartiles here are picked by index without interpolation. Example: n = 8 gives
            // sorted[6] - sorted[2].
            return sortedData[3 * data.Length / 4] - sortedData[data.Length / 4];
        }

        /// <summary>
        /// Calculates the Inter Quartile Range of the points in the given data set.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The Inter Quartile Range of the points.</returns>
        public static double InterQuartileRange(Vector data)
        {
            ArgumentCheck.NotNull(data, "data");
            if (data.Length == 0)
                return 0d;

            double[] result = Percentiles(data, quartilePercents);
            return result[1] - result[0];
        }

        /// <summary>
        /// Calculates the Inter Quartile Range of the points in the given data variable.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The Inter Quartile Range of the points.</returns>
        public static double InterQuartileRange(NumericalVariable data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.GetInterQuartileRange();
        }

        /// <summary>
        /// Returns the value of the percentile rank of the given data.
        /// </summary>
        /// <param name="data">The data set for which the percentile is calculated.</param>
        /// <param name="percent">The percentile rank.</param>
        /// <returns>The percentile value of data.</returns>
        public static double Percentile(NumericalVariable data, int percent)
        {
            ArgumentCheck.NotNull(data, "data");
            if (!(percent >= 0 && percent <= 100))
                throw new ArgumentOutOfRangeException("percent");

            // A variable that is not sorted is cloned before sorting, so the caller's variable
            // keeps its order.
            if (!data.IsSorted)
            {
                data = (NumericalVariable)data.Clone();
                data.Sort();
            }

            int n = data.Length;

            // Rank is 1-based over n + 1 positions. The integer part selects the lower neighbour,
            // and the fraction interpolates towards the next. Example: n = 9 and 25 percent give
            // 2.5, so the result is x[1] + 0.5·(x[2] - x[1]) on the sorted data.
            double rank = percent * (n + 1) / 100.0;
            int index = (int)rank;
            rank -= index;

            // A rank below 1 clamps to the smallest value, and a rank at or beyond n clamps to the
            // largest.
            if (index == 0)
                return data[0];

            if (index >= n)
                return data[data.Length - 1];

            return data[index - 1] + rank * (data[index] - data[index - 1]);
        }

        /// <summary>
        /// Returns the value of the percentile rank of the values in the given
        /// data.
        /// </summary>
        /// <param name="data">The numeric data.</param>
        /// <param name="percent">The percentile rank.</param>
        /// <returns>The percentile value of data.</returns>
        public static double Percentile(double[] data, int percent)
        {
            ArgumentCheck.NotNull(data, "data");
            if (!(percent >= 0 && percent <= 100))
                throw new ArgumentOutOfRangeException("percent");

            // The parameter is rebound to a sorted clone, so the caller's array is not reordered.
            data = (double[])data.Clone();
            System.Array.Sort(data);

            int n = data.Length;

            // 1-based rank over n + 1 positions. The fraction interpolates between neighbours.
            double rank = percent * (n + 1) / 100.0;
            int index = (int)rank;
            rank -= index;

            if (index == 0)
                return data[0];

            if (index >= n)
                return data[data.Length - 1];

            return data[index - 1] + rank * (data[index] - data[index - 1]);
        }

        /// <summary>
        /// Returns the value of the percentile rank of the values in the given
        /// data.
        /// </summary>
        /// <param name="data">The numeric data.</param>
        /// <param name="percent">The percentile rank.</param>
        /// <returns>The percentile value of data.</returns>
        public static double Percentile(Vector data, int percent)
        {
            ArgumentCheck.NotNull(data, "data");
            if (!(percent >= 0 && percent <= 100))
                throw new ArgumentOutOfRangeException("percent");

            double[] sortedData = data.ToArray();
            System.Array.Sort(sortedData);

            int n = data.Length;

            // Same 1-based (n + 1) rank rule, applied to a sorted copy of the vector.
            double rank = percent * (n + 1) / 100.0;
            int index = (int)rank;
            rank -= index;

            if (index == 0)
                return sortedData[0];

            if (index >= n)
                return sortedData[data.Length - 1];

            return sortedData[index - 1] + rank * (sortedData[index] - sortedData[index - 1]);
        }

        /// <summary>
        /// Returns the values of the percentile ranks of the given data.
        /// </summary>
        /// <param name="data">The data set for which the percentile is calculated.</param>
        /// <param name="percents">The percentile ranks.</param>
        /// <returns>The percentile values of data.</returns>
        public static double[] Percentiles(NumericalVariable data, int[] percents)
        {
            ArgumentCheck.NotNull(data, "data");
            ArgumentCheck.NotNull(percents, "percents");

            // All requested percents are validated before any sorting work is done.
            for (int i = 0; i < percents.Length; i++)
            {
                int percent = percents[i];
                if (!(percent >= 0 && percent <= 100))
                    throw new ArgumentOutOfRangeException("percents");
            }

            double[] result = new double[percents.Length];

            // The data is sorted once, and all percentiles are read from the same sorted data.
            if (!data.IsSorted)
            {
                data = (NumericalVariable)data.Clone();
                data.Sort();
            }

            int n = data.Length;
            for (int i = 0; i < percents.Length; ++i)
            {
                int percent = percents[i];

                // Same interpolation rule as Percentile. Each entry of result lines up with the
                // entry of percents at the same index.
                double rank = percent * (n + 1) / 100.0;
                int index = (int)rank;
                rank -= index;

                if (index == 0)
                    result[i] = data[0];
                else if (index >= n)
                    result[i] = data[data.Length - 1];
                else
                    result[i] = data[index - 1] + rank * (data[index] - data[index - 1]);
            }

            return result;
        }

        /// <summary>
        /// Returns the values of the percentile ranks of the values in the
        /// given data.
        /// </summary>
        /// <param name="data">The numeric data.</param>
        /// <param name="percents">The percentile rank.</param>
        /// <returns>The percentile value of data.</returns>
        public static double[] Percentiles(double[] data, int[] percents)
        {
            ArgumentCheck.NotNull(data, "data");
            ArgumentCheck.NotNull(percents, "percents");

            for (int i = 0; i < percents.Length; i++)
            {
                int percent = percents[i];
                if (!(percent >= 0 && percent <= 100))
                    throw new ArgumentOutOfRangeException("percents");
            }

            double[] result = new double[percents.Length];

            // Sorting a clone leaves the caller's array order intact.
            data = (double[])data.Clone();
            System.Array.Sort(data);

            int n = data.Length;
            for (int i = 0; i < percents.Length; ++i)
            {
                int percent = percents[i];

                // Same (n + 1) rank rule as Percentile.
                double rank = percent * (n + 1) / 100.0;
                int index = (int)rank;
                rank -= index;

                if (index == 0)
                    result[i] = data[0];
                else if (index >= n)
                    result[i] = data[data.Length - 1];
                else
                    result[i] = data[index - 1] + rank * (data[index] - data[index - 1]);
            }

            return result;
        }

        /// <summary>
        /// Returns the values of the percentile ranks of the values in the
        /// given data.
        /// </summary>
        /// <param name="data">The numeric data.</param>
        /// <param name="percents">The percentile rank.</param>
        /// <returns>The percentile value of data.</returns>
        public static double[] Percentiles(Vector data, int[] percents)
        {
            ArgumentCheck.NotNull(data, "data");
            ArgumentCheck.NotNull(percents, "percents");

            for (int i = 0; i < percents.Length; i++)
            {
                int percent = percents[i];
                if (!(percent >= 0 && percent <= 100))
                    throw new ArgumentOutOfRangeException("percents");
            }

            double[] result = new double[percents.Length];

            double[] sortedData = data.ToArray();
            System.Array.Sort(sortedData);

            int n = sortedData.Length;
            for (int i = 0; i < percents.Length; ++i)
            {
                int percent = percents[i];

                // Same (n + 1) rank rule as Percentile.
                double rank = percent * (n + 1) / 100.0;
                int index = (int)rank;
                rank -= index;

                if (index == 0)
                    result[i] = sortedData[0];
                else if (index >= n)
                    result[i] = sortedData[sortedData.Length - 1];
                else
                    result[i] = sortedData[index - 1] + rank * (sortedData[index] - sortedData[index - 1]);
            }

            return result;
        }

        #endregion

        #region More statistical moments

        #region Skewness

        /// <summary>
        /// Calculates the skewness (third moment) of a population, i.e. a sample
        /// that can be regarded as the entirety of a data set of interest.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The population skewness.</returns>
        public static double PopulationSkewness(double[] data)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return double.NaN;

            double sum = Sum(data);

            double mean = sum / data.Length;
            double varianceTotal = 0.0;
            double skewnessTotal = 0.0;

            for (int i = 0; i < data.Length; ++i)
            {
                double diff = data[i] - mean;
                double squared = diff * diff;
                varianceTotal += squared;
                skewnessTotal += diff * squared;
            }

            double var = varianceTotal;
            // Σd³/n divided by (Σd²/n)^1.5 simplifies to Σd³/Σd² · sqrt(n/Σd²). Constant data
            // gives 0/0, which is NaN.
            return skewnessTotal / var * Math.Sqrt(data.Length / var);
        }

        /// <summary>
        /// Calculates the skewness (third moment) of a population, i.e. a sample
        /// that can be regarded as the entirety of a data set of interest.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The population skewness.</returns>
        public static double PopulationSkewness(int[] data)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return double.NaN;

            double sum = Sum(data);

            double mean = sum / data.Length;
            double varianceTotal = 0.0;
            double skewnessTotal = 0.0;

            for (int i = 0; i < data.Length; ++i)
            {
                double diff = data[i] - mean;
                double squared = diff * diff;
                varianceTotal += squared;
                skewnessTotal += diff * squared;
            }

            double var = varianceTotal;
            // Population skewness: Σd³/Σd² · sqrt(n/Σd²).
            return skewnessTotal / var * Math.Sqrt(data.Length / var);
        }

        /// <summary>
        /// Calculates the skewness (third moment) of a population, i.e. a sample
        /// that can be regarded as the entirety of a data set of interest.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The population skewness.</returns>
        public static double PopulationSkewness(Vector data)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return double.NaN;

            double sum = Sum(data);

            double mean = sum / data.Length;
            double varianceTotal = 0.0;
            double skewnessTotal = 0.0;

            for (int i = 0; i < data.Length; ++i)
            {
                double diff = data[i] - mean;
                double squared = diff * diff;
                varianceTotal += squared;
                skewnessTotal += diff * squared;
            }

            double var = varianceTotal;
            // Population skewness: Σd³/Σd² · sqrt(n/Σd²).
            return skewnessTotal / var * Math.Sqrt(data.Length / var);
        }

        /// <summary>
        /// Calculates the skewness (third moment) of a population, i.e. a sample
        /// that can be regarded as the entirety of a data set of interest.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The population skewness.</returns>
        public static double PopulationSkewness(NumericalVariable data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.PopulationSkewness;
        }

        #endregion

        #region Kurtosis

        /// <summary>
        /// Calculates the kurtosis of a sample within a population.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The population kurtosis.</returns>
        public static double PopulationKurtosis(double[] data)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return double.NaN;

            double sum = Sum(data);

            double mean = sum / data.Length;
            double variance = 0.0;
            double kurtosis = 0.0;

            for (int i = 0; i < data.Length; ++i)
            {
                double diff = data[i] - mean;
                double squared = diff * diff;
                variance += squared;
                kurtosis += squared * squared;
            }

            double sqvar = variance;
            // Excess kurtosis n·Σd⁴/(Σd²)² - 3, so normally distributed data gives values near 0.
            return data.Length * kurtosis / (sqvar * sqvar) - 3.0;
        }

        /// <summary>
        /// Calculates the kurtosis of a sample within a population.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The population kurtosis.</returns>
        public static double PopulationKurtosis(int[] data)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return double.NaN;

            double sum = Sum(data);

            double mean = sum / data.Length;
            double variance = 0.0;
            double kurtosis = 0.0;

            for (int i = 0; i < data.Length; ++i)
            {
                double diff = data[i] - mean;
                double squared = diff * diff;
                variance += squared;
                kurtosis += squared * squared;
            }

            double sqvar = variance;
            // Excess population kurtosis: n·Σd⁴/(Σd²)² - 3.
            return data.Length * kurtosis / (sqvar * sqvar) - 3.0;
        }

        /// <summary>
        /// Calculates the kurtosis of a sample within a population.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The population kurtosis.</returns>
        public static double PopulationKurtosis(Vector data)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return double.NaN;

            double sum = Sum(data);

            double mean = sum / data.Length;
            double variance = 0.0;
            double kurtosis = 0.0;

            for (int i = 0; i < data.Length; ++i)
            {
                double diff = data[i] - mean;
                double squared = diff * diff;
                variance += squared;
                kurtosis += squared * squared;
            }

            double sqvar = variance;
            // Excess population kurtosis: n·Σd⁴/(Σd²)² - 3.
            return data.Length * kurtosis / (sqvar * sqvar) - 3.0;
        }

        /// <summary>
        /// Calculates the kurtosis of a sample within a population.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The population kurtosis.</returns>
        public static double PopulationKurtosis(NumericalVariable data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.PopulationKurtosis;
        }

        #endregion

        #region Skewness

        /// <summary>
        /// Calculates the (unbiased!) skewness (third moment) of a sample.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The sample skewness.</returns>
        public static double Skewness(double[] data)
        {
            ArgumentCheck.NotNull(data, "data");

            // The bias correction divides by n - 2, so fewer than three values give NaN.
            if (data.Length < 3)
                return double.NaN;

            double sum = Sum(data);

            double mean = sum / data.Length;
            double varianceTotal = 0.0;
            double skewnessTotal = 0.0;

            for (int i = 0; i < data.Length; ++i)
            {
                double diff = data[i] - mean;
                double squared = diff * diff;
                varianceTotal += squared;
                skewnessTotal += diff * squared;
            }

            double var = varianceTotal;
            // Sample-adjusted skewness: n·sqrt(n - 1)/(n - 2) · Σd³/(Σd²)^1.5.
            return data.Length * skewnessTotal / (var * (data.Length - 2))
              * Math.Sqrt((data.Length - 1) / var);
        }

        /// <summary>
        /// Calculates the (unbiased!) skewness (third moment) of a sample.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The sample skewness.</returns>
        public static double Skewness(int[] data)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length < 3)
                return double.NaN;

            double sum = Sum(data);

            double mean = sum / data.Length;
            double varianceTotal = 0.0;
            double skewnessTotal = 0.0;

            for (int i = 0; i < data.Length; ++i)
            {
                double diff = data[i] - mean;
                double squared = diff * diff;
                varianceTotal += squared;
                skewnessTotal += diff * squared;
            }

            double var = varianceTotal;
            // Same n·sqrt(n - 1)/(n - 2) adjustment as the double[] overload.
            return data.Length * skewnessTotal / (var * (data.Length - 2))
              * Math.Sqrt((data.Length - 1) / var);
        }

        /// <summary>
        /// Calculates the (unbiased!) skewness (third moment) of a sample.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The sample skewness.</returns>
        public static double Skewness(Vector data)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length < 3)
                return double.NaN;

            double sum = Sum(data);

            double mean = sum / data.Length;
            double varianceTotal = 0.0;
            double skewnessTotal = 0.0;

            for (int i = 0; i < data.Length; ++i)
            {
                double diff = data[i] - mean;
                double squared = diff * diff;
                varianceTotal += squared;
                skewnessTotal += diff * squared;
            }

            double var = varianceTotal;
            // Same n·sqrt(n - 1)/(n - 2) adjustment as the double[] overload.
            return data.Length * skewnessTotal / (var * (data.Length - 2))
              * Math.Sqrt((data.Length - 1) / var);
        }

        /// <summary>
        /// Calculates the (unbiased!) skewness (third moment) of a sample.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The sample skewness.</returns>
        public static double Skewness(NumericalVariable data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.Skewness;
        }

        #endregion

        #region Kurtosis

        /// <summary>
        /// Calculates the unbiased kurtosis of a sample within a population.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The unbiased kurtosis.</returns>
        public static double Kurtosis(double[] data)
        {
            ArgumentCheck.NotNull(data, "data");

            // At least four values are required, because the sample correction involves (n - 2)(n
            // - 3).
            if (data.Length < 4)
                return double.NaN;

            double sum = Sum(data);

            double mean = sum / data.Length;
            double variance = 0;
            double kurtosis = 0;

            for (int i = 0; i < data.Length; ++i)
            {
                double diff = data[i] - mean;
                double squared = diff * diff;
                variance += squared;
                kurtosis += squared * squared;
            }

            double sqvar = variance / data.Length;
            return kurtosis / (sqvar * sqvar) / data.Length - 3.0;
        }

        /// <summary>
        /// Calculates the unbiased kurtosis of a sample within a population.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The unbiased kurtosis.</returns>
        public static double Kurtosis(int[] data)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length < 4)
                return double.NaN;

            double sum = Sum(data);

            double mean = sum / data.Length;
            double variance = 0;
            double kurtosis = 0;

            for (int i = 0; i < data.Length; ++i)
            {
                double diff = data[i] - mean;
                double squared = diff * diff;
                variance += squared;
                kurtosis += squared * squared;
            }

            double sqvar = variance / data.Length;
            return kurtosis / (sqvar * sqvar) / data.Length - 3.0;
        }

        /// <summary>
        /// Calculates the unbiased kurtosis of a sample within a population.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The unbiased kurtosis.</returns>
        public static double Kurtosis(Vector data)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length < 4)
                return double.NaN;

            double sum = Sum(data);

            double mean = sum / data.Length;
            double variance = 0;
            double kurtosis = 0;

            for (int i = 0; i < data.Length; ++i)
            {
                double diff = data[i] - mean;
                double squared = diff * diff;
                variance += squared;
                kurtosis += squared * squared;
            }

            double sqvar = variance;
            // Sample excess kurtosis: ((n - 1)/((n - 2)(n - 3))) · ((n + 1)·g2 + 6), where g2 is
            // the population excess kurtosis.
            return (data.Length - 1.0) / ((data.Length - 2) * (data.Length - 3))
              * ((data.Length + 1) * (data.Length * kurtosis / (sqvar * sqvar) - 3.0) + 6.0);
        }

        /// <summary>
        /// Calculates the unbiased kurtosis of a sample within a population.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>The unbiased kurtosis.</returns>
        public static double Kurtosis(NumericalVariable data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.Kurtosis;
        }

        #endregion

        #region Moments

        /// <summary>
        /// Calculates the moment with the given degree around the zero point for 
        /// the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="degree">The degree.</param>
        /// <returns>The Moment.</returns>
        public static double Moment(double[] data, int degree)
        {
            ArgumentCheck.NotNull(data, "data");
            if (degree < 1)
                throw new ArgumentOutOfRangeException("degree");

            if (data.Length == 0)
                return double.NaN;

            double moment = 0;
            for (int i = 0; i < data.Length; ++i)
                moment += Elementary.Pow(data[i], degree);

            return moment / data.Length;
        }

        /// <summary>
        /// Calculates the moment with the given degree around the zero point for 
        /// the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="degree">The degree.</param>
        /// <returns>The Moment.</returns>
        public static double Moment(int[] data, int degree)
        {
            ArgumentCheck.NotNull(data, "data");
            if (degree < 1)
                throw new ArgumentOutOfRangeException("degree");

            if (data.Length == 0)
                return double.NaN;

            switch (degree)
            {
                // The first raw moment is the mean.
                case 1: // same as mean
                    return Mean(data);
                // The second raw moment is Σx²/n.
                case 2: // same as variance with Σ(xi - 0 = xi)
                    return Stats.SumOfSquares(data) / data.Length;
            }

            double moment = 0;
            for (int i = 0; i < data.Length; ++i)
                moment += Elementary.Pow(data[i], degree);

            return moment / data.Length;
        }

        /// <summary>
        /// Calculates the moment with the given degree around the zero point for 
        /// the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="degree">The degree.</param>
        /// <returns>The Moment.</returns>
        public static double Moment(Vector data, int degree)
        {
            ArgumentCheck.NotNull(data, "data");
            if (degree < 1)
                throw new ArgumentOutOfRangeException("degree");

            if (data.Length == 0)
                return double.NaN;

            switch (degree)
            {
                case 1: // same as mean
                    return Mean(data);
                case 2: // same as variance with Σ(xi - 0 = xi)
                    return Stats.SumOfSquares(data) / data.Length;
            }

            double moment = 0;
            for (int i = 0; i < data.Length; ++i)
                moment += Elementary.Pow(data[i], degree);

            return moment / data.Length;
        }

        /// <summary>
        /// Calculates the moment with the given degree around the zero point for 
        /// the given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="degree">The degree.</param>
        /// <returns>The Moment.</returns>
        public static double Moment(NumericalVariable data, int degree)
        {
            ArgumentCheck.NotNull(data, "data");
            if (degree < 1)
                throw new ArgumentOutOfRangeException("degree");

            if (data.Length == 0)
                return double.NaN;

            switch (degree)
            {
                case 1: // same as mean
                    return data.Mean;
                case 2: // same as variance with Σ(xi - 0 = xi)
                    return data.SumOfSquares / data.Length;
            }

            double moment = 0;
            for (int i = 0; i < data.Length; ++i)
                moment += Elementary.Pow(data[i], degree);

            return moment / data.Length;
        }

        /// <summary>
        /// Calculates the moment with the given degree around the mean of the
        /// given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="degree">The degree.</param>
        /// <returns>The Moment.</returns>
        public static double CentralMoment(double[] data, int degree)
        {
            ArgumentCheck.NotNull(data, "data");
            if (degree < 1)
                throw new ArgumentOutOfRangeException("degree");

            if (data.Length == 0)
                return double.NaN;

            // The first central moment is zero by definition, so no pass over the data is needed.
            if (degree == 1)
                return 0;

            // The mean is computed first, so this takes two passes. Each deviation is raised to
            // the degree.
            double mean = Mean(data);
            double moment = 0;
            for (int i = 0; i < data.Length; ++i)
                moment += Elementary.Pow(data[i] - mean, degree);

            return moment / data.Length;
        }

        /// <summary>
        /// Calculates the moment with the given degree around the mean of the
        /// given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="degree">The degree.</param>
        /// <returns>The Moment.</returns>
        public static double CentralMoment(int[] data, int degree)
        {
            ArgumentCheck.NotNull(data, "data");
            if (degree < 1)
                throw new ArgumentOutOfRangeException("degree");

            if (data.Length == 0)
                return double.NaN;

            if (degree == 1)
                return 0;

            double mean = Mean(data);
            double moment = 0;
            for (int i = 0; i < data.Length; ++i)
                moment += Elementary.Pow(data[i] - mean, degree);

            return moment / data.Length;
        }

        /// <summary>
        /// Calculates the moment with the given degree around the mean of the
        /// given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="degree">The degree.</param>
        /// <returns>The Moment.</returns>
        public static double CentralMoment(Vector data, int degree)
        {
            ArgumentCheck.NotNull(data, "data");
            if (degree < 1)
                throw new ArgumentOutOfRangeException("degree");

            if (data.Length == 0)
                return double.NaN;

            if (degree == 1)
                return 0;

            double mean = Mean(data);
            double moment = 0;
            for (int i = 0; i < data.Length; ++i)
                moment += Elementary.Pow(data[i] - mean, degree);

            return moment / data.Length;
        }

        /// <summary>
        /// Calculates the moment with the given degree around the mean of the
        /// given data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="degree">The degree.</param>
        /// <returns>The Moment.</returns>
        public static double CentralMoment(NumericalVariable data, int degree)
        {
            ArgumentCheck.NotNull(data, "data");
            if (degree < 1)
                throw new ArgumentOutOfRangeException("degree");

            if (data.Length == 0)
                return double.NaN;

            if (degree == 1)
                return 0;

            double mean = Mean(data);
            double moment = 0;
            for (int i = 0; i < data.Length; ++i)
                moment += Elementary.Pow(data[i] - mean, degree);

            return moment / data.Length;
        }

        #endregion

        #region Covariance

        /// <summary>
        /// Calculates the covariance of the two data sets.
        /// </summary>
        /// <param name="data1">The first array of data.</param>
        /// <param name="data2">The second array of data</param>
        /// <returns>The covariance.</returns>
        public static double Covariance(double[] data1, double[] data2)
        {
            ArgumentCheck.NotNull(data1, "data1");
            ArgumentCheck.NotNull(data2, "data2");
            if (data1.Length != data2.Length)
                throw new DimensionMismatchException(DimensionType.Length, "data1",
                   DimensionType.Length, "data2");

            double totalX = 0;
            double totalY = 0;
            double total = 0;
            for (int i = 0; i < data1.Length; ++i)
            {
                double x = data1[i];
                double y = data2[i];

                totalX += x;
                totalY += y;
                total += x * y;
            }

            // Shortcut formula (Σxy - ΣxΣy/n)/(n - 1), computed in one pass. A single pair divides
            // by zero.
            int n = data1.Length;
            return (total - totalX * totalY / n) / (n - 1);
        }

        /// <summary>
        /// Calculates the covariance of the two data sets.
        /// </summary>
        /// <param name="data1">The first array of data.</param>
        /// <param name="data2">The second array of data</param>
        /// <returns>The covariance.</returns>
        public static double Covariance(Vector data1, Vector data2)
        {
            ArgumentCheck.NotNull(data1, "data1");
            ArgumentCheck.NotNull(data2, "data2");
            if (data1.Length != data2.Length)
                throw new DimensionMismatchException(DimensionType.Length, "data1",
                   DimensionType.Length, "data2");

            double totalX = 0;
            double totalY = 0;
            double total = 0;
            for (int i = 0; i < data1.Length; ++i)
            {
                double x = data1[i];
                double y = data2[i];

                totalX += x;
                totalY += y;
                total += x * y;
            }

            // Shortcut formula (Σxy - ΣxΣy/n)/(n - 1), computed in one pass.
            int n = data1.Length;
            return (total - totalX * totalY / n) / (n - 1);
        }

        /// <summary>
        /// Calculates the covariance matrix for the given matrix of observation values.
        /// </summary>
        /// <param name="matrix">An <m>m</m> x <m>n</m> matrix, where <m>m</m> is the number
        /// of observations, and <m>n</m> is the number of variables.</param>
        /// <param name="missingValueAction">Indicates how to treat missing values.</param>
        /// <returns>An <m>n</m> x <m>n</m> covariance matrix.</returns>
        public static SymmetricMatrix CovarianceMatrix(Matrix matrix, MultipleMissingValueAction missingValueAction)
        {
            ArgumentCheck.NotNull(matrix, "matrix");
            switch (missingValueAction)
            {
                case MultipleMissingValueAction.Ignore:
                    return CovarianceMatrix(matrix);
                case MultipleMissingValueAction.DiscardMinimal:
                    // Each column mean comes from a NumericalVariable, and then each covariance is
                    // taken over rows where both columns have values.
                    Vector columnMeans = Vector.Create(matrix.ColumnCount);
                    SymmetricMatrix result = Matrix.CreateSymmetric(matrix.ColumnCount);
                    for (int i = 0; i < result.RowCount; i++)
                    {
                        Vector column1 = matrix.Columns[i];
                        columnMeans[i] = new NumericalVariable(column1).Mean;

                        // Only j ≤ i is filled, because the symmetric result mirrors the other
                        // triangle.
                        for (int j = 0; j <= i; j++)
                        {
                            Vector column2 = i == j ? column1 : matrix.Columns[j];

                            result[i, j] = Stats.Covariance((IList<double>)column1, columnMeans[i], (IList<double>)column2, columnMeans[j]);
                        }
                    }
                    return result;
                case MultipleMissingValueAction.Fail:
                default:
                    throw new NotSupportedException();
            }
        }

        /// <summary>
        /// Calculates the covariance of the two data sets, based on the given mean values.
        /// </summary>
        /// <param name="data1">The first array of data.</param>
        /// <param name="mean1">The mean of the first array of data.</param>
        /// <param name="data2">The second array of data</param>
        /// <param name="mean2">The mean of the second array of data.</param>
        /// <returns>The covariance.</returns>
        private static double Covariance(IList<double> data1, double mean1, IList<double> data2, double mean2)
        {
            ArgumentCheck.NotNull(data1, "data1");
            ArgumentCheck.NotNull(data2, "data2");
            if (data1.Count != data2.Count)
                throw new DimensionMismatchException(DimensionType.Length, "data1",
                   DimensionType.Length, "data2");

            double total = 0;
            int n = 0;
            for (int i = 0; i < data1.Count; ++i)
            {
                double x = data1[i];
                double y = data2[i];

                // Pairs with a NaN on either side are dropped, and n counts only the complete
                // pairs. The means are passed in, so they may include values from dropped pairs.
                if (Elementary.IsNaN(x) || Elementary.IsNaN(y))
                    continue;

                total += (x - mean1) * (y - mean2);
                ++n;
            }

            return total / (n - 1);
        }

        /// <summary>
        /// Calculates the covariance of the two variables.
        /// </summary>
        /// <param name="variable1">The first array of data.</param>
        /// <param name="variable2">The second array of data</param>
        /// <returns>The covariance.</returns>
        public static double Covariance(NumericalVariable variable1, NumericalVariable variable2)
        {
            ArgumentCheck.NotNull(variable1, "variable1");
            ArgumentCheck.NotNull(variable2, "variable2");
            if (variable1.Length != variable2.Length)
                throw new DimensionMismatchException(DimensionType.Length, "variable1",
                   DimensionType.Length, "variable2");

            return variable1.GetCovariance(variable2);
        }

        /// <summary>
        /// Calculates the covariance matrix for the given matrix of observation values.
        /// </summary>
        /// <param name="matrix">An <m>m</m> x <m>n</m> matrix, where <m>m</m> is the number
        /// of observations, and <m>n</m> is the number of variables.</param>
        /// <returns>An <m>n</m> x <m>n</m> covariance matrix.</returns>
        public static SymmetricMatrix CovarianceMatrix(Matrix matrix)
        {
            ArgumentCheck.NotNull(matrix, "matrix");

            // Implementation
            //
            // Note that the rows contain the observations, so we need to take
            // averages over the rows. A manipulation of the covariance formulas
            // shows that we need X'X, where X is the centered sample matrix. 

            Vector columnMeans = Stats.ColumnMeans(matrix);
            // Sum over observations of (row - mean)(row - mean)ᵀ, which is X'X for the centred
            // data. Dividing by m - 1 gives the sample covariance.
            var result = Matrix.CreateSymmetric(matrix.ColumnCount);
            foreach (Vector row in matrix.Rows)
                result.AddOuterProduct(row - columnMeans);
            result.Multiply(1.0 / (matrix.RowCount - 1));
            return result;
        }

        /// <summary>
        /// Calculates the covariance matrix for the given variables.
        /// </summary>
        /// <param name="variables">An array of variables.</param>
        /// <returns>An <m>n</m> x <m>n</m> covariance matrix.</returns>
        /// <remarks>
        /// The variables must all have the same length to calculate the
        /// covariance matrix. Missing values are excluded from the calculations
        /// pairwise. If one of the variables has a missing value, still the
        /// value of the other variable is used to calculate the variance.
        /// </remarks>
        public static SymmetricMatrix CovarianceMatrix(NumericalVariable[] variables)
        {
            ArgumentCheck.NotNull(variables, "variables");
            // No variables give a 0×0 matrix. A single variable gives a 1×1 matrix holding its
            // variance.
            if (variables.Length == 0)
                return Matrix.CreateSymmetric(0);
            if (variables.Length == 1)
            {
                if (variables[0] == null)
                    throw new ArgumentException(StringResources.GetString("notAllNotNull"));
                var result0 = Matrix.CreateSymmetric(1);
                result0[0, 0] = variables[0].Variance;
                return result0;
            }

            // All variables must be non-null and of equal length, because observation i is read
            // from each of them.
            int n = -1;
            for (int i = 0; i < variables.Length; i++)
            {
                if (variables[i] == null)
                    throw new ArgumentException(StringResources.GetString("notAllNotNull"));
                if (i == 0)
                    n = variables[i].Length;
                else if (n != variables[i].Length)
                    throw new ArgumentException(StringResources.GetString("notAllSameLength"));
            }
            DenseVector means = Vector.Create(variables.Length);
            for (int i = 0; i < variables.Length; i++)
                means.SetValue(variables[i].Mean, i);
            var result = Matrix.CreateSymmetric(variables.Length);
            DenseVector dl = Vector.Create(variables.Length);
            // dl is reused for every observation. It is the centred observation vector, whose
            // outer product is added to result.
            for (int i = 0; i < n; i++)
            {
                for (int j = 0; j < variables.Length; j++)
                    dl.SetValue(variables[j][i] - means.GetValue(j), j);
                result.AddOuterProduct(dl);
            }
            result.Multiply(1.0 / (n - 1));
            return result;
        }

        #endregion

        #region Correlation

        /// <summary>
        /// Calculates the autocorrelation of the given variable with the given lag.
        /// </summary>
        /// <param name="data">The data variable.</param>
        /// <param name="lag">The lag (integer) for the autocorrelation.</param>
        /// <returns>The autocorrelation of the given variable.</returns>
        public static double Autocorrelation(double[] data, int lag)
        {
            ArgumentCheck.NotNull(data, "data");
            // A lag of 0 correlates the series with itself, so the result is exactly 1.
            if (lag == 0)
                return 1;

            // A lag of -k gives the same pairs as k, so the sign is dropped.
            lag = Math.Abs(lag);

            // At least lag + 1 values are needed to form one lagged pair.
            if (lag >= data.Length)
                throw new InsufficientDataException(lag + 1, data.Length);

            double mean = Mean(data);
            double total = 0.0;
            for (int i = lag; i < data.Length; ++i)
            {
                total += (data[i] - mean) * (data[i - lag] - mean);
            }

            // PopulationVariance·n equals Σ(x - mean)², the standard denominator for the lag-k
            // autocorrelation.
            return total / PopulationVariance(data) / data.Length;
        }

        /// <summary>
        /// Calculates the autocorrelation of the given variable with the given lag.
        /// </summary>
        /// <param name="data">The data variable.</param>
        /// <param name="lag">The lag (integer) for the autocorrelation.</param>
        /// <returns>The autocorrelation of the given variable.</returns>
        public static double Autocorrelation(Vector data, int lag)
        {
            ArgumentCheck.NotNull(data, "data");
            if (lag == 0)
                return 1;

            lag = Math.Abs(lag);

            if (lag >= data.Length)
                throw new InsufficientDataException(lag + 1, data.Length);

            double mean = Mean(data);
            double total = 0.0;
            for (int i = lag; i < data.Length; ++i)
            {
                total += (data[i] - mean) * (data[i - lag] - mean);
            }

            return total / PopulationVariance(data) / data.Length;
        }

        /// <summary>
        /// Calculates the autocorrelation of the given variable with the given lag.
        /// </summary>
        /// <param name="data">The data variable.</param>
        /// <param name="lag">The lag (integer) for the autocorrelation.</param>
        /// <returns>The autocorrelation of the given variable.</returns>
        public static double Autocorrelation(NumericalVariable data, int lag)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.GetAutocorrelation(lag);
        }

        /// <summary>
        /// Calculates the autocorrelation of the given variable with a lag of 1.
        /// </summary>
        /// <param name="data">The data variable.</param>
        /// <returns>The autocorrelation of the given variable.</returns>
        public static double Autocorrelation(double[] data)
        {
            ArgumentCheck.NotNull(data, "data");
            return Autocorrelation(data, 1);
        }

        /// <summary>
        /// Calculates the autocorrelation of the given variable with a lag of 1.
        /// </summary>
        /// <param name="data">The data variable.</param>
        /// <returns>The autocorrelation of the given variable.</returns>
        public static double Autocorrelation(Vector data)
        {
            return Autocorrelation(data, 1);
        }

        /// <summary>
        /// Calculates the autocorrelation of the given variable with a lag of 1.
        /// </summary>
        /// <param name="data">The data variable.</param>
        /// <returns>The autocorrelation of the given variable.</returns>
        public static double Autocorrelation(NumericalVariable data)
        {
            ArgumentCheck.NotNull(data, "data");
            return data.GetAutocorrelation(1);
        }

        /// <summary>
        /// Calculates the correlation of the two given data sets.
        /// </summary>
        /// <param name="data1">The first data set.</param>
        /// <param name="data2">The second data set.</param>
        /// <returns>The correlation.</returns>
        public static double Correlation(double[] data1, double[] data2)
        {
            ArgumentCheck.NotNull(data1, "data1");
            ArgumentCheck.NotNull(data2, "data2");
            if (data1.Length != data2.Length)
                throw new DimensionMismatchException(DimensionType.Length, "data1",
                  DimensionType.Length, "data2");

            // We just use the aggregator code.
            return
              Extreme.Collections.Aggregators.Correlation.Aggregate(
                (Extreme.Mathematics.Generic.Vector<double>)data1,
                (Extreme.Mathematics.Generic.Vector<double>)data2);
        }

        /// <summary>
        /// Calculates the correlation of the two given data sets.
        /// </summary>
        /// <param name="data1">The first data set.</param>
        /// <param name="data2">The second data set.</param>
        /// <returns>The correlation.</returns>
        public static double Correlation(Vector data1, Vector data2)
        {
            ArgumentCheck.NotNull(data1, "data1");
            ArgumentCheck.NotNull(data2, "data2");
            if (data1.Length != data2.Length)
                throw new DimensionMismatchException(DimensionType.Length, "data1",
                  DimensionType.Length, "data2");

            // We just use the aggregator code.
            var tempData1 = Extreme.Mathematics.Generic.Vector<double>.Create(data1.Length, data1.AsDenseVector().Storage);
            var tempData2 = Extreme.Mathematics.Generic.Vector<double>.Create(data2.Length, data2.AsDenseVector().Storage);
            return
              Extreme.Collections.Aggregators.Correlation.Aggregate(tempData1, tempData2);
        }

        /// <summary>
        /// Calculates the correlation of the two given data sets.
        /// </summary>
        /// <param name="variable1">The first data set.</param>
        /// <param name="variable2">The second data set.</param>
        /// <returns>The correlation.</returns>
        public static double Correlation(NumericalVariable variable1, NumericalVariable variable2)
        {
            ArgumentCheck.NotNull(variable1, "variable1");
            ArgumentCheck.NotNull(variable2, "variable2");
            if (variable1.Length != variable2.Length)
                throw new DimensionMismatchException(DimensionType.Length, "variable1",
                  DimensionType.Length, "variable2");

            return variable1.GetCorrelation(variable2);
        }

        private static SymmetricMatrix PerformIterations(SymmetricMatrix matrix, double tolerance, int maxIterations)
        {
            // The tolerance is relative. It is scaled by the matrix size times the Frobenius norm
            // of the input.
            tolerance *= matrix.RowCount * matrix.FrobeniusNorm();
            SymmetricMatrix yCurrent = matrix;
            int iter = 1;
            double lastDifferenceNorm = double.MaxValue;

            // ΔS is the correction term carried between steps. It is subtracted before each
            // projection and recomputed after it.
            SymmetricMatrix ΔSCurrent = Matrix.CreateSymmetric(matrix.RowCount);

            // The loop stops when successive iterates change by no more than the tolerance, or
            // after maxIterations steps.
            while (lastDifferenceNorm > tolerance)
            {
                SymmetricMatrix R = yCurrent;
                SymmetricMatrix X = SymmetricMatrix.Extract(yCurrent - ΔSCurrent, yCurrent.RowCount, 0, 0,
                                                             yCurrent.TriangleMode);
                yCurrent = PerformIteration(X);
                ΔSCurrent = SymmetricMatrix.Extract(yCurrent - X, yCurrent.RowCount, 0, 0,
                                                     yCurrent.TriangleMode);
                Vector d = yCurrent.GetDiagonal().SetValue(1);
                lastDifferenceNorm = (yCurrent - R).FrobeniusNorm();
                ++iter;
                if (iter > maxIterations)
                    break;
            }

            return yCurrent;
        }

        private static SymmetricMatrix PerformIteration(SymmetricMatrix xCurrent)
        {
            EigenvalueDecomposition eigenValueDecomposition = xCurrent.GetEigenvalueDecomposition();

            // A matrix with no negative eigenvalues is already positive semidefinite and is
            // returned unchanged.
            if (eigenValueDecomposition.RealEigenvalues.Min() >= 0d)
                return xCurrent;

            // Negative eigenvalues are clamped to 0. Q·sqrt(D) times its transpose rebuilds Q·D·Qᵀ
            // with those eigenvalues removed.
            Vector d = Vector.Sqrt(Vector.Max(0.0, eigenValueDecomposition.RealEigenvalues));
            Matrix qk = eigenValueDecomposition.RealEigenvectors;

            Matrix qkd = qk.ToDenseMatrix().ScaleColumns(d);
            return SymmetricMatrix.FromOuterProduct(qkd, MatrixOperationSide.Right);
        }

        private static SymmetricMatrix PerformScaledProjection(SymmetricMatrix matrixA)
        {
            EigenvalueDecomposition eigenValueDecomposition = matrixA.GetEigenvalueDecomposition();

            // A matrix that is already positive semidefinite is returned unchanged.
            if (eigenValueDecomposition.RealEigenvalues.Min() >= 0d)
                return matrixA;

            Vector d = Vector.Sqrt(Vector.Max(0.0, eigenValueDecomposition.RealEigenvalues));
            Matrix qk = eigenValueDecomposition.RealEigenvectors;
            
            // Each row of Q·sqrt(D) is divided by its norm, so the rebuilt matrix has ones on the
            // diagonal.
            Vector w = qk.ApplyToRows(k => 1/ k.WeightedNorm(d));
            Matrix dw = qk.ToDenseMatrix().ScaleColumns(d).ScaleRows(w);
            SymmetricMatrix y = SymmetricMatrix.FromOuterProduct(dw, MatrixOperationSide.Right);

            Matrix scalableA = y.Multiply(1 - y.RowCount * MachineEpsilon);
            Vector yDiagonal = y.GetDiagonal().MultiplyInPlace(1.0 + y.RowCount * MachineEpsilon);

            return y;
        }

        private static SymmetricMatrix SolveNearestCorrelationMatrixProblem(SymmetricMatrix matrix)
        {
            EigenvalueDecomposition eigenValueDecomposition = matrix.GetEigenvalueDecomposition();

            // A matrix that is already positive semidefinite is returned unchanged.
            if (eigenValueDecomposition.RealEigenvalues.Min() >= 0)
                return matrix;

            Vector d = Vector.Sqrt(Vector.Max(0.0, eigenValueDecomposition.RealEigenvalues));
            Matrix qp = eigenValueDecomposition.RealEigenvectors;

            // Scales each row to unit norm, so that (W·Q·sqrt(D))(W·Q·sqrt(D))ᵀ has a unit
            // diagonal.
            Vector w = qp.ApplyToRows(q => 1 / q.WeightedNorm(d));
            Matrix dw = qp.ToDenseMatrix().ScaleColumns(d).ScaleRows(w);
            SymmetricMatrix result = SymmetricMatrix.FromOuterProduct(dw, MatrixOperationSide.Right);
            // Off-diagonal entries shrink by n·ε and the diagonal grows by n·ε. This nudges the
            // result to stay positive definite under round-off.
            result.Multiply(1 - result.RowCount * MachineEpsilon);
            Vector resultDiagonal = result.GetDiagonal().MultiplyInPlace(1.0 + result.RowCount * MachineEpsilon);
            return result;
        }

        public static SymmetricMatrix NearestCorrelationMatrix(SymmetricMatrix matrix,
                                                                      NearestCorrelationMatrixAlgorithm algorithm)
        {
            // Defaults are a relative tolerance of 1e-10 and at most 100 iterations.
            return NearestCorrelationMatrix(matrix, algorithm, 1e-10, 100);
        }

        public static SymmetricMatrix NearestCorrelationMatrix(SymmetricMatrix matrix,
                                                                      NearestCorrelationMatrixAlgorithm algorithm,
                                                                      double tolerance, int maxIterations)
        {
            switch (algorithm)
            {
                case NearestCorrelationMatrixAlgorithm.AlternatingProjections:
                    return PerformIterations(matrix, tolerance, maxIterations);

                case NearestCorrelationMatrixAlgorithm.ScaledProjection:
                    return PerformScaledProjection(matrix);

                default:
                    throw new ArgumentOutOfRangeException("algorithm");
            }
        }

        public static SymmetricMatrix NearestCorrelationMatrix(SymmetricMatrix matrix)
        {
            return SolveNearestCorrelationMatrixProblem(matrix);
        }

        /// <summary>
        /// Calculates the correlation matrix for the given matrix of observation values.
        /// </summary>
        /// <param name="matrix">An <m>m</m> x <m>n</m> matrix, where <m>m</m> is the number
        /// of observations, and <m>n</m> is the number of variables.</param>
        /// <returns>An <m>n</m> x <m>n</m> correlation matrix.</returns>
        public static SymmetricMatrix CorrelationMatrix(Matrix matrix)
        {
            ArgumentCheck.NotNull(matrix, "matrix");
            SymmetricMatrix covarianceMatrix = Stats.CovarianceMatrix(matrix);
            Vector dl = Vector.Sqrt(covarianceMatrix.GetDiagonal());
            TriangularMatrix upperTriangle = TriangularMatrix.ExtractUpperTriangle(covarianceMatrix);
            Matrix atemp = upperTriangle.UnscaleColumns(dl).UnscaleRows(dl);
            return covarianceMatrix;
        }

        /// <summary>
        /// Calculates the correlation matrix for the given variables.
        /// </summary>
        /// <param name="variables">An array of variables.</param>
        /// <returns>An <m>n</m> x <m>n</m> correlation matrix.</returns>
        /// <remarks>
        /// The variables must all have the same length to calculate the
        /// correlation matrix. Missing values are excluded from the
        /// calculations pairwise. If one of the variables has a missing value,
        /// still the value of the other variable is used to calculate the
        /// covariance.
        /// </remarks>
        public static SymmetricMatrix CorrelationMatrix(NumericalVariable[] variables)
        {
            ArgumentCheck.NotNull(variables, "variables");
            SymmetricMatrix covarianceMatrix = Stats.CovarianceMatrix(variables);
            Vector dl = Vector.Sqrt(covarianceMatrix.GetDiagonal());
            TriangularMatrix triangularMatrix = TriangularMatrix.ExtractUpperTriangle(covarianceMatrix);
            Matrix atemp = triangularMatrix.UnscaleColumns(dl).UnscaleRows(dl);

            return covarianceMatrix;
        }

        /// <summary>
        /// Calculates the rank correlation of the given data.
        /// </summary>
        /// <param name="data1">The data.</param>
        /// <param name="data2">The second data.</param>
        /// <returns>The rank correlation.</returns>
        public static double RankCorrelation(double[] data1, double[] data2)
        {
            ArgumentCheck.NotNull(data1, "data1");
            ArgumentCheck.NotNull(data2, "data2");

            int n = data1.Length;

            if (n != data2.Length)
                throw new DimensionMismatchException(DimensionType.Length, "data1",
                    DimensionType.Length, "data2");

            // Calculate ranks

            double[] x = Stats.Ranks(data1);
            double[] y = Stats.Ranks(data2);

            double sum = 0;
            for (int i = 0; i < x.Length; ++i)
            {
                double diff = x[i] - y[i];
                sum += diff * diff;
            }

            double m = x.Length;
            // Spearman's formula 1 - 6Σd²/(n(n² - 1)). Example: identical rankings give Σd² = 0
            // and a result of 1.
            return 1 - 6 * sum / m / (m * m - 1);
        }

        /// <summary>
        /// Calculates the rank correlation of the given data.
        /// </summary>
        /// <param name="data1">The data.</param>
        /// <param name="data2">The second data.</param>
        /// <returns>The rank correlation.</returns>
        public static double RankCorrelation(Vector data1, Vector data2)
        {
            ArgumentCheck.NotNull(data1, "data1");
            ArgumentCheck.NotNull(data2, "data2");

            int n = data1.Length;

            if (n != data2.Length)
                throw new DimensionMismatchException(DimensionType.Length, "data1",
                    DimensionType.Length, "data2");

            // Calculate ranks

            Vector x = Stats.Ranks(data1);
            Vector y = Stats.Ranks(data2, RankTiebreaker.Average, 0.0);

            // The vector overload takes the Pearson correlation of the two rank vectors.
            return Stats.Correlation(x, y);
        }

        /// <summary>
        /// Calculates the rank correlation of the given data.
        /// </summary>
        /// <param name="variable1">The first variable.</param>
        /// <param name="variable2">The second variable.</param>
        /// <returns>The rank correlation.</returns>
        public static double RankCorrelation(NumericalVariable variable1, NumericalVariable variable2)
        {
            ArgumentCheck.NotNull(variable1, "variable1");
            ArgumentCheck.NotNull(variable2, "variable2");

            if (variable1.Length != variable2.Length)
                throw new DimensionMismatchException(DimensionType.Length, "variable1",
                    DimensionType.Length, "variable2");

            return variable1.GetRankCorrelation(variable2);
        }

        #endregion

        #endregion

        #region Ranks

        /// <summary>
        /// Calculates Kendall's tau for the two given data sets.
        /// </summary>
        /// <param name="data1">The first data set.</param>
        /// <param name="data2">The second data set.</param>
        /// <returns>The value of Kendall's tau for the given data.</returns>
        public static double KendallTau(double[] data1, double[] data2)
        {
            ArgumentCheck.NotNull(data1, "data1");
            ArgumentCheck.NotNull(data2, "data2");

            int n = data1.Length;

            if (n != data2.Length)
                throw new DimensionMismatchException(DimensionType.Length, "data1",
                    DimensionType.Length, "data2");

            // Below 46300, n(n - 1) still fits in an int (46300·46299 ≈ 2.14e9 < 2^31), so the
            // int-counter version can be used.
            if (n < 46300)
                return SmallKendallTau(data1, data2);

            long ties1 = 0;
            long ties2 = 0;
            long result = 0;
            for (int i = 0; i < data1.Length; ++i)
            {
                double x1 = data1[i];
                double y1 = data2[i];

                for (int j = i + 1; j < data1.Length; ++j)
                {
                    double x2 = data1[j];
                    double y2 = data2[j];

                    // Interchanges

                    if (x1 == x2)
                    {
                        ++ties1;
                        if (y1 == y2)
                            ++ties2;
                    }
                    else if (y1 == y2)
                    {
                        ++ties2;
                    }
                    else if ((x1 < x2) ^ (y1 < y2))
                    {
                        --result;
                    }
                    else
                    {
                        ++result;
                    }
                }
            }

            // The cast to long keeps n(n - 1) from overflowing for large n.
            double total = (long)n * (n - 1) / 2;

            // tau-b: (concordant - discordant) / sqrt((pairs - x ties)(pairs - y ties)).
            return result / Math.Sqrt((total - ties1) * (total - ties2));
        }

        private static double SmallKendallTau(double[] data1, double[] data2)
        {
            int ties1 = 0;
            int ties2 = 0;
            int result = 0;
            for (int i = 0; i < data1.Length; ++i)
            {
                double x1 = data1[i];
                double y1 = data2[i];

                for (int j = i + 1; j < data2.Length; ++j)
                {
                    double x2 = data1[j];
                    double y2 = data2[j];

                    if (x1 == x2)
                    {
                        ++ties1;
                        if (y1 == y2)
                            ++ties2;
                    }
                    else if (y1 == y2)
                    {
                        ++ties2;
                    }
                    else if ((x1 < x2) ^ (y1 < y2))
                    {
                        --result;
                    }
                    else
                    {
                        ++result;
                    }
                }
            }

            int n = data1.Length;
            // n(n - 1) is computed in int, which is only valid because callers restrict n to below
            // 46300.
            double total = n * (n - 1) / 2;

            return result / Math.Sqrt((total - ties2) * (total - ties1));
        }

        /// <summary>
        /// Calculates Kendall's tau for the two given data sets.
        /// </summary>
        /// <param name="data1">The first data set.</param>
        /// <param name="data2">The second data set.</param>
        /// <returns>The value of Kendall's tau for the given data.</returns>
        public static double KendallTau(Vector data1, Vector data2)
        {
            ArgumentCheck.NotNull(data1, "data1");
            ArgumentCheck.NotNull(data2, "data2");

            int n = data1.Length;

            if (n != data2.Length)
                throw new DimensionMismatchException(DimensionType.Length, "data1",
                    DimensionType.Length, "data2");

            // Same size split as the array overload: the int counters are used while n(n - 1) fits
            // in an int.
            if (n < 46300)
                return SmallKendallTau(data1, data2);

            long ties1 = 0;
            long ties2 = 0;
            long result = 0;
            for (int i = 0; i < data1.Length; ++i)
            {
                double x1 = data1[i];
                double y1 = data2[i];

                for (int j = i + 1; j < data1.Length; ++j)
                {
                    double x2 = data1[j];
                    double y2 = data2[j];

                    // Interchanges

                    if (x1 == x2)
                    {
                        ++ties1;
                        if (y1 == y2)
                            ++ties2;
                    }
                    else if (y1 == y2)
                    {
                        ++ties2;
                    }
                    else if ((x1 < x2) ^ (y1 < y2))
                    {
                        --result;
                    }
                    else
                    {
                        ++result;
                    }
                }
            }

            double total = (long)n * (n - 1) / 2;

            return result / Math.Sqrt((total - ties1) * (total - ties2));
        }

        private static double SmallKendallTau(Vector data1, Vector data2)
        {
            int ties1 = 0;
            int ties2 = 0;
            int result = 0;
            for (int i = 0; i < data1.Length; ++i)
            {
                double x1 = data1.GetValue(i);
                double y1 = data2.GetValue(i);

                for (int j = i + 1; j < data2.Length; ++j)
                {
                    double x2 = data1.GetValue(j);
                    double y2 = data2.GetValue(j);

                    if (x1 == x2)
                    {
                        ++ties1;
                        if (y1 == y2)
                            ++ties2;
                    }
                    else if (y1 == y2)
                    {
                        ++ties2;
                    }
                    else if ((x1 < x2) ^ (y1 < y2))
                    {
                        --result;
                    }
                    else
                    {
                        ++result;
                    }
                }
            }

            int n = data1.Length;
            double total = n * (n - 1) / 2;

            return result / Math.Sqrt((total - ties2) * (total - ties1));
        }

        /// <summary>
        /// Calculates the ranks of the values in the given data set. If
        /// multiple elements have the same values, the average of their
        /// ranks is calculated.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>An array of ranks corresponding to the original values
        /// in <paramref name="data"/>.</returns>
        public static double[] Ranks(double[] data)
        {
            return Ranks(data, RankTiebreaker.Average, 0d);
        }

        /// <summary>
        /// Calculates the ranks of the values in the given data set.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="tiebreaker">Indicates how to break a tie: by using
        /// the average rank, the minimum or maximum rank of the tied values.</param>
        /// <param name="tolerance">The accepted numerical tolerance with
        /// which ties are defined.</param>
        /// <returns>An array of ranks corresponding to the original values
        /// in <paramref name="data"/>.</returns>
        public static double[] Ranks(double[] data, RankTiebreaker tiebreaker, double tolerance)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return new double[0];
            // A single value has rank 1, unless it is NaN, in which case its rank stays NaN.
            if (data.Length == 1)
                return new double[1] { Elementary.IsNaN(data[0]) ? double.NaN : 1 };

            // Ranking works on a clone, so the caller's array is left as passed.
            data = (double[])data.Clone();
            double size;
            double[] result = Ranking.O(data, tiebreaker, tolerance, out size);
            return result;
        }

        /// <summary>
        /// Calculates the ranks of the values in the given array of dates and times.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>An array of ranks corresponding to the original values
        /// in <paramref name="data"/>.</returns>
        /// <remarks>If multiple elements have the same values, the average of their
        /// ranks is calculated.</remarks>
        public static double[] Ranks(DateTime[] data)
        {
            return Ranks(data, RankTiebreaker.Average, TimeSpan.Zero);
        }

        /// <summary>
        /// Calculates the ranks of the values in the given data set.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="tiebreaker">Indicates how to break a tie: by using
        /// the average rank, the minimum or maximum rank of the tied values.</param>
        /// <param name="tolerance">The accepted difference with 
        /// which ties are defined.</param>
        /// <returns>An array of ranks corresponding to the original values
        /// in <paramref name="data"/>.</returns>
        public static double[] Ranks(DateTime[] data, RankTiebreaker tiebreaker, TimeSpan tolerance)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return new double[0];
            if (data.Length == 1)
                return new double[1] { 1 };

            data = (DateTime[])data.Clone();
            // Two dates within the given tolerance of each other count as tied.
            double[] result = Ranking.O(data, tiebreaker, (x, y) => x - y <= tolerance);
            return result;
        }

        /// <summary>
        /// Calculates the ranks of the values in the given data set. If
        /// multiple elements have the same values, the average of their
        /// ranks is calculated.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns>An array of ranks corresponding to the original values
        /// in <paramref name="data"/>.</returns>
        public static DenseVector Ranks(Vector data)
        {
            return Ranks(data, RankTiebreaker.Average, 0d);
        }

        /// <summary>
        /// Calculates the ranks of the values in the given data set.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="tiebreaker">Indicates how to break a tie: by using
        /// the average rank, the minimum or maximum rank of the tied values.</param>
        /// <param name="tolerance">The accepted numerical tolerance with
        /// which ties are defined.</param>
        /// <returns>An array of ranks corresponding to the original values
        /// in <paramref name="data"/>.</returns>
        public static DenseVector Ranks(Vector data, RankTiebreaker tiebreaker, double tolerance)
        {
            ArgumentCheck.NotNull(data, "data");

            if (data.Length == 0)
                return Vector.Create(new double[0]);
            if (data.Length == 1)
                return Vector.Create(
                    new double[1] { Elementary.IsNaN(data[0]) ? double.NaN : 1 });

            // ToArray gives a separate array for ranking, so the vector is not touched.
            double[] dataArray = data.ToArray();
            double size;
            double[] result = Ranking.O(dataArray, tiebreaker, tolerance, out size);
            return Vector.Create(result, true);
        }

        /// <summary>
        /// Calculates the Blom scores corresponding to the given ranks.
        /// </summary>
        /// <param name="ranks">A set of ranks.</param>
        /// <returns>A variable containing the corresponding scores.</returns>
        /// <remarks>Blom scores are defined as
        /// <m>y_B(r) = \Phi \left( \frac{4 r - 3}{4n + 1}\right),</m>
        /// where <m>r</m> is the rank and <m>\Phi</m> is the normal cumulative
        /// distribution function.</remarks>
        public static NumericalVariable BlomScores(IList<double> ranks)
        {
            ArgumentCheck.NotNull(ranks, "ranks");
            double[] result = new double[ranks.Count];
            // f·(r - 0.375) equals (4r - 3)/(4n + 1). Example: n = 4 and r = 1 give 0.625/4.25 ≈
            // 0.147 before the inverse normal CDF is applied.
            double f = 1.0 / (ranks.Count + 0.25);
            for (int i = 0; i < result.Length; ++i)
            {
                double d = f * (ranks[i] - 0.375);
                result[i] = NormalDistribution.Standard.InverseDistributionFunction(d);
            }
            return new NumericalVariable("BlomScores", result, true);
        }

        /// <summary>
        /// Calculates the Tukey scores corresponding to the given ranks.
        /// </summary>
        /// <param name="ranks">A set of ranks.</param>
        /// <returns>A variable containing the corresponding scores.</returns>
        /// <remarks>Tukey scores are defined as
        /// <m>y_T(r) = \Phi \left( \frac{3 r - 1}{3 n + 1}\right),</m>
        /// where <m>r</m> is the rank and <m>\Phi</m> is the normal cumulative
        /// distribution function.</remarks>
        public static NumericalVariable TukeyScores(IList<double> ranks)
        {
            ArgumentCheck.NotNull(ranks, "ranks");
            double[] result = new double[ranks.Count];
            double tukeyConst = 1.0 / 3.0;
            // f·(r - 1/3) equals (3r - 1)/(3n + 1), so ranks 1..n map strictly inside (0, 1).
            double f = 1.0 / (ranks.Count + tukeyConst);
            for (int i = 0; i < result.Length; ++i)
            {
                double d = f * (ranks[i] - tukeyConst);
                result[i] = NormalDistribution.Standard.InverseDistributionFunction(d);
            }
            return new NumericalVariable("TukeyScores", result, true);
        }

        /// <summary>
        /// Calculates the <see href="http://de.wikipedia.org/wiki/Van_der_Waerden-Test">Van der Waerden scores</see>
        /// corresponding to the given ranks.
        /// </summary>
        /// <param name="ranks">A set of ranks.</param>
        /// <returns>A variable containing the corresponding scores.</returns>
        /// <remarks>Van der Waerden scores are defined as
        /// <m>y_n(r) = \Phi^{-1} \left( \frac{r}{n + 1}\right),</m>
        /// where <m>r</m> is the rank and <m>\Phi</m> is the normal cumulative
        /// distribution function.</remarks>
        public static NumericalVariable VanDerWaerdenScores(IList<double> ranks)
        {
            ArgumentCheck.NotNull(ranks, "ranks");
            double[] result = new double[ranks.Count];
            // r/(n + 1) keeps ranks 1..n strictly inside (0, 1), so the inverse normal CDF stays
            // finite.
            double f = 1.0 / (ranks.Count + 1);
            for (int i = 0; i < result.Length; ++i)
            {
                double d = f * ranks[i];
                result[i] = NormalDistribution.Standard.InverseDistributionFunction(d);
            }
            return new NumericalVariable("vanderWaerdenScores", result, true);
        }

        /// <summary>
        /// Calculates the Blom scores corresponding to the given ranks.
        /// </summary>
        /// <param name="ranks">A set of ranks.</param>
        /// <returns>A variable containing the corresponding scores.</returns>
        /// <remarks>Blom scores are defined as
        /// <m>y_B(r) = \Phi \left( \frac{4 r - 3}{4n + 1}\right),</m>
        /// where <m>r</m> is the rank and <m>\Phi</m> is the normal cumulative
        /// distribution function.</remarks>
        public static NumericalVariable BlomScores(IList<int> ranks)
        {
            ArgumentCheck.NotNull(ranks, "ranks");
            double[] result = new double[ranks.Count];
            // f·(r - 0.375) equals (4r - 3)/(4n + 1).
            double f = 1.0 / (ranks.Count + 0.25);
            for (int i = 0; i < result.Length; ++i)
            {
                double d = f * (ranks[i] - 0.375);
                result[i] = NormalDistribution.Standard.InverseDistributionFunction(d);
            }
            return new NumericalVariable("BlomScores", result, true);
        }

        /// <summary>
        /// Calculates the Tukey scores corresponding to the given ranks.
        /// </summary>
        /// <param name="ranks">A set of ranks.</param>
        /// <returns>A variable containing the corresponding scores.</returns>
        /// <remarks>Tukey scores are defined as
        /// <m>y_T(r) = \Phi \left( \frac{3 r - 1}{3 n + 1}\right),</m>
        /// where <m>r</m> is the rank and <m>\Phi</m> is the normal cumulative
        /// distribution function.</remarks>
        public static NumericalVariable TukeyScores(IList<int> ranks)
        {
            ArgumentCheck.NotNull(ranks, "ranks");
            double[] result = new double[ranks.Count];
            double tukeyConst = 1.0 / 3.0;
            // f·(r - 1/3) equals (3r - 1)/(3n + 1).
            double f = 1.0 / (ranks.Count + tukeyConst);
            for (int i = 0; i < result.Length; ++i)
            {
                double d = f * (ranks[i] - tukeyConst);
                result[i] = NormalDistribution.Standard.InverseDistributionFunction(d);
            }
            return new NumericalVariable("TukeyScores", result, true);
        }

        /// <summary>
        /// Calculates the <see href="http://de.wikipedia.org/wiki/Van_der_Waerden-Test">Van der Waerden scores</see>
        /// corresponding to the given ranks.
        /// </summary>
        /// <param name="ranks">A set of ranks.</param>
        /// <returns>A variable containing the corresponding scores.</returns>
        /// <remarks>Van der Waerden scores are defined as
        /// <m>y_n(r) = \Phi^{-1} \left( \frac{r}{n + 1}\right),</m>
        /// where <m>r</m> is the rank and <m>\Phi</m> is the normal cumulative
        /// distribution function.</remarks>
        public static NumericalVariable VanDerWaerdenScores(IList<int> ranks)
        {
            ArgumentCheck.NotNull(ranks, "ranks");
            double[] result = new double[ranks.Count];
            // r/(n + 1) keeps the argument inside (0, 1).
            double f = 1.0 / (ranks.Count + 1);
            for (int i = 0; i < result.Length; ++i)
            {
                double d = f * ranks[i];
                result[i] = NormalDistribution.Standard.InverseDistributionFunction(d);
            }
            return new NumericalVariable("vanderWaerdenScores", result, true);
        }
        #endregion

        #region Processing Missing Values

        /// <summary>
        /// NaN never compares equal to itself, so NaN as the missing-value marker needs this
        /// explicit check.
        /// </summary>
        private static bool equals(double a, double b)
        {
            if (Elementary.IsNaN(a) && Elementary.IsNaN(b))
                return true;
            return a == b;
        }

        public static double[] ProcessMissingValues(double[] data, double missingValue,
            MissingValueAction action, double replacementValue)
        {
            ArgumentCheck.NotNull(data, "data");
            // The replace actions write into data itself and return the same array. Only Default
            // can allocate a new one.
            double[] result = data;

            switch (action)
            {
                case MissingValueAction.Ignore:
                    break;

                case MissingValueAction.ReplaceWithValue:
                    for (int i = 0; i < data.Length; ++i)
                    {
                        double d = data[i];
                        if (equals(d, missingValue))
                            data[i] = replacementValue;
                    }
                    break;

                case MissingValueAction.Fail:
                    for (int i = 0; i < data.Length; ++i)
                    {
                        double d = data[i];
                        if (equals(d, missingValue))
                            throw new MissingValueException();
                    }
                    break;

                case MissingValueAction.ReplaceWithPrevious:
                    // A missing value at the start has no previous value, so it receives
                    // replacementValue.
                    double currentDefault = replacementValue;
                    for (int i = 0; i < data.Length; ++i)
                    {
                        double d = data[i];
                        if (equals(d, missingValue))
                            data[i] = currentDefault;
                        else
                            currentDefault = d;
                    }
                    break;

                case MissingValueAction.ReplaceWithNext:
                    // The scan runs backwards, so each gap takes the next valid value. A missing
                    // value at the end gets replacementValue.
                    double newDefault = replacementValue;
                    for (int i = data.Length - 1; i >= 0; --i)
                    {
                        double d = data[i];
                        if (equals(d, missingValue))
                            data[i] = newDefault;
                        else
                            newDefault = d;
                    }
                    break;

                case MissingValueAction.Default:
                    int count = 0;
                    for (int i = 0; i < data.Length; ++i)
                    {
                        double d = data[i];
                        if (equals(d, missingValue))
                            count++;
                    }

                    // When every value is missing, the original array is returned unchanged rather
                    // than an empty one.
                    if (count < data.Length)
                    {
                        result = new double[data.Length - count];
                        int j = 0;
                        for (int i = 0; i < data.Length; ++i)
                        {
                            double d = data[i];
                            if (!equals(d, missingValue))
                                result[j++] = d;
                        }
                    }
                    break;

                default:
                    throw new ArgumentOutOfRangeException("action");
            }

            return result;
        }

        /// <summary>
        /// Replaces missing values in the given data array with the provided replacement value.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="action">The action to perform for missing values.</param>
        /// <param name="replacementValue">The replacement value to use if <paramref name="action"/> is
        /// <see cref="MissingValueAction.ReplaceWithValue"/>, <see cref="MissingValueAction.ReplaceWithPrevious"/>
        /// or <see cref="MissingValueAction.ReplaceWithNext"/>.</param>
        /// <returns>The processed data.</returns>
        public static double[] ProcessMissingValues(double[] data,
            MissingValueAction action, double replacementValue)
        {
            return ProcessMissingValues(data, double.NaN, action, replacementValue);
        }

        /// <summary>
        /// Replaces missing values in the given data array.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="action">The action to perform for missing values.</param>
        /// <returns>The processed data.</returns>
        public static double[] ProcessMissingValues(double[] data,
            MissingValueAction action)
        {
            return ProcessMissingValues(data, double.NaN, action, 0);
        }

        /// <summary>
        /// Replaces missing values in the given data array with the provided replacement value.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="missingValue">The value that indicates a missing value.</param>
        /// <param name="action">The action to perform for missing values.</param>
        /// <param name="replacementValue">The replacement value to use if <paramref name="action"/> is
        /// <see cref="MissingValueAction.ReplaceWithValue"/>, <see cref="MissingValueAction.ReplaceWithPrevious"/>
        /// or <see cref="MissingValueAction.ReplaceWithNext"/>.</param>
        /// <returns>The processed data.</returns>
        public static Vector ProcessMissingValues(Vector data, double missingValue,
            MissingValueAction action, double replacementValue)
        {
            ArgumentCheck.NotNull(data, "data");
            // The replace actions modify the passed vector in place.
            Vector result = data;

            switch (action)
            {
                case MissingValueAction.Ignore:
                    break;

                case MissingValueAction.ReplaceWithValue:
                    for (int i = 0; i < data.Length; ++i)
                    {
                        double d = data.GetValue(i);
                        if (equals(d, missingValue))
                            data.SetValue(replacementValue, i);
                    }
                    break;

                case MissingValueAction.Fail:
                    for (int i = 0; i < data.Length; ++i)
                    {
                        double d = data.GetValue(i);
                        if (equals(d, missingValue))
                            throw new MissingValueException();
                    }
                    break;

                case MissingValueAction.ReplaceWithPrevious:
                    // Leading missing values take replacementValue, and later ones carry the last
                    // valid value forward.
                    double currentDefault = replacementValue;
                    for (int i = 0; i < data.Length; ++i)
                    {
                        double d = data.GetValue(i);
                        if (equals(d, missingValue))
                            data.SetValue(currentDefault, i);
                        else
                            currentDefault = d;
                    }
                    break;

                case MissingValueAction.ReplaceWithNext:
                    // The backward scan fills each gap with the next valid value. Trailing gaps
                    // get replacementValue.
                    double newDefault = replacementValue;
                    for (int i = data.Length - 1; i >= 0; --i)
                    {
                        double d = data.GetValue(i);
                        if (equals(d, missingValue))
                            data.SetValue(newDefault, i);
                        else
                            newDefault = d;
                    }
                    break;

                case MissingValueAction.Default:
                    int count = 0;
                    for (int i = 0; i < data.Length; ++i)
                    {
                        double d = data.GetValue(i);
                        if (equals(d, missingValue))
                            count++;
                    }

                    // When all values are missing, the input vector is returned unchanged.
                    if (count < data.Length)
                    {
                        result = (Vector)new double[data.Length - count];
                        int j = 0;
                        for (int i = 0; i < data.Length; ++i)
                        {
                            double d = data.GetValue(i);
                            if (!equals(d, missingValue))
                                result.SetValue(d, j++);
                        }
                    }
                    break;

                default:
                    throw new ArgumentOutOfRangeException("action");
            }

            return result;
        }


        /// <summary>
        /// Replaces missing values in the given data array with the provided replacement value.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="action">The action to perform for missing values.</param>
        /// <param name="replacementValue">The replacement value to use if <paramref name="action"/> is
        /// <see cref="MissingValueAction.ReplaceWithValue"/>, <see cref="MissingValueAction.ReplaceWithPrevious"/>
        /// or <see cref="MissingValueAction.ReplaceWithNext"/>.</param>
        /// <returns>The processed data.</returns>
        public static Vector ProcessMissingValues(Vector data,
            MissingValueAction action, double replacementValue)
        {
            return ProcessMissingValues(data, double.NaN, action, replacementValue);
        }

        /// <summary>
        /// Replaces missing values in the given data array.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="action">The action to perform for missing values.</param>
        /// <returns>The processed data.</returns>
        public static Vector ProcessMissingValues(Vector data,
            MissingValueAction action)
        {
            return ProcessMissingValues(data, double.NaN, action, 0);
        }

        #endregion // Processing Missing Values
        #region Savitsky-Golay Smoothing

        /// <summary>
        /// Calculates default Savitsky-Golay coefficients for the given span.
        /// </summary>
        /// <param name="span">The data window span. Must be odd.</param>
        /// <returns>A vector containing the coefficients for a linear approximation.</returns>
        public static DenseVector GetSavitskyGolayCoefficients(int span)
        {
            // Defaults are a quadratic fit, a centred point, and no derivative. Example: span 5
            // gives the classic smoothing weights (-3, 12, 17, 12, -3)/35.
            return GetSavitskyGolayCoefficients(span, 2, (span - 1) / 2, 0);
        }

        /// <summary>
        /// Calculates generic linear Savitsky-Golay coefficients for the given window span.
        /// </summary>
        /// <param name="span">The data window span. Must be odd.</param>
        /// <param name="polynomialDegree">The degree of an approximating polynomial.
        /// Must be smaller than <paramref name="span"/>.</param>
        /// <returns>A vector containing the coefficients for a linear approximation.</returns>
        public static DenseVector GetSavitskyGolayCoefficients(int span, int polynomialDegree)
        {
            return GetSavitskyGolayCoefficients(span, polynomialDegree, (span - 1) / 2, 0);
        }

        /// <summary>
        /// Calculates generic linear Savitsky-Golay coefficients for the given window span
        /// and given index of the current weight.
        /// </summary>
        /// <param name="span">The data window span. Must be odd.</param>
        /// <param name="polynomialDegree">The degree of an approximating polynomial.
        /// Must be smaller than <paramref name="span"/>.</param>
        /// <param name="currentWeightIndex">The index of the current weight in the window.
        /// Must be positive and smaller than <paramref name="span"/>.</param>
        /// <returns>A vector containing the coefficients for a linear approximation.</returns>
        public static DenseVector GetSavitskyGolayCoefficients(int span, int polynomialDegree,
            int currentWeightIndex)
        {
            return GetSavitskyGolayCoefficients(span, polynomialDegree, currentWeightIndex, 0);
        }

        /// <summary>
        /// Calculates generic linear Savitsky-Golay coefficients for the given window span,
        /// index of the current weight and derivative order to approximate.
        /// </summary>
        /// <param name="span">The data window span. Must be odd.</param>
        /// <param name="polynomialDegree">The degree of an approximating polynomial.
        /// Must be smaller than <paramref name="span"/>.</param>
        /// <param name="currentWeightIndex">The index of the current weight in the window.
        /// Must be positive and smaller than <paramref name="span"/>.</param>
        /// <param name="derivativeOrder">The order of the derivative to approximate.
        /// Must be smaller than <paramref name="polynomialDegree"/>.</param>
        /// <returns>A vector containing the coefficients for a linear approximation.</returns>
        public static DenseVector GetSavitskyGolayCoefficients(int span, int polynomialDegree,
            int currentWeightIndex, int derivativeOrder)
        {
            if (span < 0)
                throw new ArgumentOutOfRangeException("span");

            // An even span is rejected.
            if ((span & 1) == 0)
                throw new ArgumentOutOfRangeException("span", "The span must be odd.");

            if (currentWeightIndex < 0 || currentWeightIndex >= span)
                throw new ArgumentOutOfRangeException("currentWeightIndex");

            if (polynomialDegree < 0)
                throw new ArgumentOutOfRangeException("polynomialDegree");

            // A derivative order above the polynomial degree would select a row that does not
            // exist.
            if (derivativeOrder < 0 || derivativeOrder > polynomialDegree)
                throw new ArgumentOutOfRangeException("derivativeOrder");

            if (span < polynomialDegree)
                throw new ArgumentException("The span of the Savitsky-Golay window must be greater than the order of the polynomial.");

            // Window offsets run from -currentWeightIndex to span - 1 - currentWeightIndex, so
            // offset 0 is the point being estimated.
            int startIndex = -currentWeightIndex;
            int endIndex = span - currentWeightIndex - 1;

            // From(currentWeightIndex, 0) shifts row indexing so that negative offsets can be used
            // directly.
            Array2D<double> matrix = new Array2D<double>(span, polynomialDegree + 1).From(currentWeightIndex, 0);
            for (int i = startIndex; i <= endIndex; ++i)
            {
                // Row i is the Vandermonde row 1, i, i², …, i^degree.
                double d = 1.0;
                matrix[i, 0] = d;
                for (int j = 1; j <= polynomialDegree; ++j)
                {
                    d *= i;
                    matrix[i, j] = d;
                }
            }
            Matrix m = Matrix.Create(span, polynomialDegree + 1, matrix.From(-currentWeightIndex, 0));
            // Solving (MᵀM)X = Mᵀ gives the least-squares pseudo-inverse. Row k maps window values
            // to the k-th polynomial coefficient.
            Matrix products =
                SymmetricMatrix.FromOuterProduct(m).Solve(m.Transpose());
            // The k-th coefficient times k! is the k-th derivative at offset 0, so the chosen row
            // is scaled by the factorial.
            Vector result = products.GetRow(derivativeOrder) * Special.Factorial(derivativeOrder);

            return result.AsDenseVector();
        }

        #endregion
    }
}
