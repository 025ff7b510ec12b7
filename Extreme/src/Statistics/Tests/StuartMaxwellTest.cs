/*
 * Computes the Stuart-Maxwell statistic for two paired categorical samples with the same number of
 * levels. It cross-tabulates the pairs and builds the vector of row-minus-column marginal
 * differences and a matrix of disagreement counts over all levels but the last. It then returns
 * the quadratic form V'W⁻¹V. The upper-tail chi-square distribution's degrees of freedom are fixed
 * at construction from the first sample's level count.
 */
using System;
using System.Linq;
using Extreme.Statistics.Distributions;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Statistics.Tests
{
    /// <summary>
    /// The Stuart-Maxwell test tests the equality of marginal frequencies in paired samples.
    /// </summary>
    /// <remarks>
    /// The Stuart-Maxwell test is a generalization of the McNemar test from dichotomous
    /// variables to variables with multiple levels.
    /// </remarks>
    public sealed class StuartMaxwellTest : HypothesisTest
    {
        CategoricalVariable sample1;
        CategoricalVariable sample2;

        /// <summary>
        /// Initializes a new instance of the <see cref="StuartMaxwellTest"/> class.
        /// </summary>
        /// <param name="sample1">A (paired to the second sample) sample of categorical observations.</param>
        /// <param name="sample2">The second (paired to the first) sample of categorical observations.</param>
        /// <exception cref="ArgumentNullException"><paramref name="sample1"/> or <paramref name="sample2"/>
        /// is <codse>null</codse>.</exception>
        public StuartMaxwellTest(CategoricalVariable sample1, CategoricalVariable sample2)
            : base(HypothesisType.OneTailedUpper, 0.05, new ChiSquareDistribution(sample1 == null ? 1 : sample1.Scale.Count - 1))
        {
            // The base initializer tests sample1 for null before reading its scale and falls back
            // to one degree of freedom, so a null argument reaches this ArgumentNullException
            // instead of failing in the initializer.
            if (object.ReferenceEquals(sample1, null)) { throw new ArgumentNullException("sample1"); }
            if (object.ReferenceEquals(sample2, null)) { throw new ArgumentNullException("sample2"); }
            if (sample1.Scale.Count != sample2.Scale.Count) { throw new ArgumentException(StringResources.GetString("statSampleMustHaveSameNumberOfLevels")); }
            if (sample1.Length != sample2.Length) { throw new Extreme.Mathematics.DimensionMismatchException(Mathematics.DimensionType.Length, "sample1", Mathematics.DimensionType.Length, "sample2"); }

            this.sample1 = sample1;
            this.sample2 = sample2;
        }

        protected override double CalculateStatistic()
        {
            int k1 = sample1.Scale.Count;
            int k2 = sample2.Scale.Count;
            if (k1 != k2)
            {
                throw new ArgumentException(StringResources.GetString("statSampleMustHaveSameNumberOfLevels"));
            }

            int N = sample1.Length;
            if (N != sample2.Length)
            {
                throw new Extreme.Mathematics.DimensionMismatchException(Mathematics.DimensionType.Length, "sample1", Mathematics.DimensionType.Length, "sample2");
            }

            int n = sample1.Length;
            // u is a constant-1 variable given to the cross-tabulation, and only the cell counts
            // are read afterwards.
            NumericalVariable u = new NumericalVariable(new ConstantVector(n, 1.0));
            CellArray array = new CellArray(u, sample1, sample2);
            array.Compute();

            int k = k1;
            bool[] differentZero = new bool[k];
            // A level whose diagonal count equals both its row and column totals appears in no
            // disagreeing pair. Its V entry and its whole W row would be zero and make W singular,
            // so it is dropped. The last level is never examined.
            for (int i = 0; i < k1 - 1; i++)
            {
                if (array[sample1.Scale[i], sample2.Scale[i]].Count == array[sample1.Scale[i], Cell.All].Count &&
                    array[sample1.Scale[i], sample2.Scale[i]].Count == array[Cell.All, sample2.Scale[i]].Count)
                {
                    differentZero[i] = true;
                    k--;
                }
            }
            // One more is subtracted for the last level, which is left out because the marginal
            // differences over all levels sum to zero.
            k--;

            SymmetricMatrix W = Matrix.CreateSymmetric(k);
            DenseVector Vi = Vector.Create(k);

            int j = 0;
            for (int i = 0; i < k1 - 1; i++)
            {
                if (differentZero[i])
                {
                    continue;
                }

                // For example, row totals 10 and 6 against column totals 8 and 7 for the first two
                // levels give V = (2, -1).
                Vi[j] = array[sample1.Scale[i], Cell.All].Count - array[Cell.All, sample2.Scale[i]].Count;

                // Row total plus column total minus twice the agreeing count equals the number of
                // disagreeing pairs that involve level i.
                W[j, j] = array[sample1.Scale[i], Cell.All].Count + array[Cell.All, sample2.Scale[i]].Count - 2 * array[sample1.Scale[i], sample2.Scale[i]].Count;
                int n2 = j + 1;
                for (int m = i + 1; m < k1 - 1; m++)
                {
                    if (differentZero[m])
                    {
                        continue;
                    }

                    // Only entries right of the diagonal are assigned. n2 is the packed column
                    // index that skips dropped levels, and the value is minus the pairs that swap
                    // between levels i and m.
                    W[j, n2] = -(array[sample1.Scale[i], sample2.Scale[m]].Count + array[sample1.Scale[m], sample2.Scale[i]].Count);

                    n2++;
                }

                j++;
            }

            // Solves W x = V instead of inverting W, then returns V·x.
            return Vi.DotProduct(W.Solve(Vi));
        }
    }
}
