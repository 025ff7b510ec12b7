namespace Extreme {
    using Extreme.Mathematics;
    using Extreme.Mathematics.LinearAlgebra;

    /// <summary>
    /// Dual steepest-edge pricing: a row's infeasibility is squared and divided by its edge weight.
    /// </summary>
    class DualSteepestEdgePricing : Pricing {
        const int SMALLVECCOUNT = 6000;
        double[] deweights;


        public DualSteepestEdgePricing() { }

        public override void UseBasis(SimplexBasis basis) {
            // The weights array is taken by reference, so updates made by the basis are seen
            // without copying.
            deweights = basis.get_DualWeights().StorageArray;
        }


        /// <summary>
        /// Unlike the base class, the returned value is the signed residual and is never negated.
        /// </summary>
        public override int SelectLeavingRow(Vector A, DenseVector w, DenseVector b, bool devex, out double value, out SimplexVariableStatus newState) {
            var solution = new PricingCandidate() { index = -1 };
            int n = A.Length;

            ISparseVector<double> aSparse = A as ISparseVector<double>;
            if (!ReferenceEquals(aSparse, null)) {
                var aS = aSparse.GetStoredEntries();
                ScoreRows(aS.Indexes, aS.Values, w.StorageArray, b.StorageArray, devex, aS.Beg, aS.End, solution);
            }
            else {
                double[] Ad = A.AsDenseVector().StorageArray;
                ScoreRows(Ad, w.StorageArray, b.StorageArray, devex, 0, n, solution);
            }

            newState = solution.state;
            value = solution.inf;
            return solution.index;
        }

        /// <summary>
        /// Scores the stored entries of a sparse vector of residuals. Ties go to the later row
        /// because of the &gt;=.
        /// </summary>
        private void ScoreRows(int[] indices, double[] values, double[] w, double[] cb, bool devex, int index, int count, PricingCandidate solution) {
            while (index < count) {
                int j = indices[index];

                double wj = values[index];
                double val = wj * wj / deweights[j];
                if (val >= solution.weightedInf) {
                    solution.weightedInf = val;
                    solution.inf = wj;
                    solution.index = j;
                    solution.state = wj > 0 ? SimplexVariableStatus.BB : SimplexVariableStatus.AB;
                }
                index++;
            }
        }

        private void ScoreRows(double[] A, double[] w, double[] cb, bool devex, int j, int n, Pricing.PricingCandidate solution) {
            // Overflows can occur if A[j] is large and w[j] is huge.
            // Overflows also occur if A[j] is close to zero, since
            // then the values of alpha will be near epsilon.               
            for (; j < n; j++) {
                double value = A[j];
                // Check for numerical overflow
                double ej = w[j];
                if (Elementary.IsFinite(ej)) {
                    double residual = value - ej; // AW: makes sure that eta doesn't have to taken to be abs(eta)
                    if (residual > 0) {
                        if (devex && ej != 0)
                            continue;
                        // Weighted score is residual²/weight. For example, residual 2 with weight
                        // 4 gives 1.
                        double inf = residual * residual / deweights[j];
                        if (inf > solution.weightedInf) {
                            solution.weightedInf = inf;
                            solution.inf = residual;
                            solution.index = j;
                            solution.state = SimplexVariableStatus.BB; // at higher bound
                            continue;
                        }
                    }
                }

                // Check for numerical overflow
                double cbj = cb[j];
                if (Elementary.IsFinite(cbj)) {
                    double residual = value - cbj;
                    if (residual < 0) {
                        if (devex && cbj != 0)
                            continue;
                        double inf = residual * residual / deweights[j];
                        if (inf > solution.weightedInf) {
                            solution.weightedInf = inf;
                            solution.inf = residual;
                            solution.index = j;
                            solution.state = SimplexVariableStatus.AB; // at lower bound
                        }
                    }
                }
            }
        }
    }
}
