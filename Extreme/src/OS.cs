/*
 * Ratio tests for the simplex method. PrimalTest scans the rows for the one whose bound limits the
 * step of the variable entering the basis. DualTest scans the nonzeros of a pivot row for the
 * column whose ratio limits the dual step, and breaks near-ties in favor of larger pivots.
 */
namespace Extreme {
    using System;
    using Extreme.Mathematics;
    using Extreme.Mathematics.LinearAlgebra;

    class OS : RatioTest {
        public OS(RevisedSimplex linearProgram) : base(linearProgram) { }

        /// <summary>
        /// Starts with the entering variable's own range brh[i]−brg[i] as the limit, and flips the
        /// direction when i is at BB. Each row gives a ratio against brs or brt depending on the
        /// sign. For example, a range of 4 and a row with denominator 2 and numerator 6 give 3 &lt;
        /// 4, so that row is chosen. It returns −1 when no row beats the range. newState is always
        /// O.
        /// </summary>
        public override int PrimalTest(SimplexBasis basis, int i, out SimplexVariableStatus newState) {
            int rowWithMinimumUpperBound = -1;
            var rowCount = basis.get_RowCount();

            // Compute the quotient test
            newState = SimplexVariableStatus.O;
            var upperMinusLower = simplexMethod.brh[i] - simplexMethod.brg[i];
            var boundMultiplier = (basis.GetState(i) == SimplexVariableStatus.BB) ? -1 : 1;
            var minimumUpperBound = upperMinusLower;
            for (var k = 0; k < rowCount; k++) {
                var denominator = simplexMethod.brm.GetValue(k) * boundMultiplier;
                // Pivots smaller than 1e-3 in magnitude are skipped, which guards against dividing
                // by tiny numbers.
                if (Math.Abs(denominator) < 1e-3)
                    continue;

                var newUpperLimit = (denominator < 0.0) ? (simplexMethod.brl.GetValue(k) - simplexMethod.brs.GetValue(k)) / denominator : (simplexMethod.brl.GetValue(k) - simplexMethod.brt.GetValue(k)) / denominator;
                if (newUpperLimit < minimumUpperBound) {
                    rowWithMinimumUpperBound = k;
                    minimumUpperBound = newUpperLimit;
                }
            }

            return rowWithMinimumUpperBound;
        }

        /// <summary>
        /// sigma orients the row entries. A column at AB qualifies only with slope &gt; 1e-7, one
        /// at BB only with slope &lt; −1e-7, and Z columns are ignored; any other state always
        /// qualifies. It returns the column with the smallest B[j]/slope, or −1 with minUpper left
        /// at double.MaxValue.
        /// </summary>
        public override int DualTest(SimplexBasis basis, SimplexVariableStatus orientation, double tolerance, DenseVector B, SparseVector A, out double minUpper) {
            SimplexVariableStatus[] states = ((BasisVariableStates)basis).O;
            int rowWithMinimumIneligibility = -1;
            double sigma = orientation == SimplexVariableStatus.BB ? 1 : -1;
            minUpper = double.MaxValue;
            var absoluteValueOfMostLimitedAp = 0.0;

            foreach (IndexValuePair item in A.NonzeroComponents) {
                int j = item.Index;
                SimplexVariableStatus at = states[j];
                double slope = sigma * item.Value;
                switch (at) {
                    case SimplexVariableStatus.Z:
                        continue;
                    case SimplexVariableStatus.AB:
                        if (slope <= 1e-7)
                            continue;
                        break;
                    case SimplexVariableStatus.BB:
                        if (slope >= -1e-7)
                            continue;
                        break;
                }
                var upperMinusResidual = B.GetValue(j) / slope;

                if (upperMinusResidual < minUpper) {
                    minUpper = upperMinusResidual;
                    rowWithMinimumIneligibility = j;
                    absoluteValueOfMostLimitedAp = Math.Abs(slope);
                }
                else {
                    // When ratios lie within 1e-12 of each other, the candidate with the larger
                    // |slope| wins, favoring the larger pivot.
                    if (upperMinusResidual < minUpper + 1.0e-12) {
                        if (Math.Abs(slope) > absoluteValueOfMostLimitedAp) {
                            minUpper = upperMinusResidual;
                            rowWithMinimumIneligibility = j;
                            absoluteValueOfMostLimitedAp = Math.Abs(slope);
                        }
                    }
                }
            }

            return rowWithMinimumIneligibility;
        }
    }
}
