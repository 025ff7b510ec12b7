/*
 * Base pricing for the simplex method, which subclasses can override. SelectEnteringColumn picks
 * the nonbasic column whose reduced cost most violates its sign condition and flags it so that it
 * is set aside on later calls. SelectLeavingRow picks the basic position whose value lies furthest
 * outside its bounds. The tolerance applies only to entering selection. The flag array persists
 * across calls and is sized on first use.
 */
namespace Extreme {
    using System;
    using System.Linq;
    using Extreme.Mathematics;
    using Extreme.Mathematics.LinearAlgebra;

    class Pricing {

        /// <summary>
        /// Reduced costs within this distance of the correct sign are treated as optimal; the
        /// setter rejects negative values.
        /// </summary>
        double AbsoluteTolerance = 1e-7;
        bool[] marked;
        bool resetMarked;

        public Pricing() { }

        public double Tolerance {
            get { return AbsoluteTolerance; }
            set {
                if (value < 0) throw new ArgumentOutOfRangeException("value");
                AbsoluteTolerance = value;
            }
        }

        public virtual void UseBasis(SimplexBasis basis) {
        }

        /// <summary>
        /// Scans columns at AB whose reduced cost v &lt; −tol and columns at BB whose v &gt; tol,
        /// scoring them −|v| and taking the lowest. The returned value is that score, negative on
        /// success and double.MaxValue when the index is −1.
        /// </summary>
        public virtual int SelectEnteringColumn(SimplexBasis basis, DenseVector u, bool devex, out double value) {
            int index = -1;
            value = double.MaxValue;
            SimplexVariableStatus[] states = ((BasisVariableStates)basis).O;
            int n = states.Length;
            if (marked == null)
            {
                marked = new bool[n];
                resetMarked = false;
            }
            DenseVector cb = u;

            for (int M = 0; M <= 1; M++) // search twice with different values of marked
            {
                for (int j = 0; j < n; j++)
                {
                    // A column is scanned only when its flag equals resetMarked, so a column
                    // chosen earlier stays excluded until resetMarked flips.
                    if (marked[j] != resetMarked)
                        continue;

                    switch (states[j])
                    {
                        case SimplexVariableStatus.AB:

                            double v = cb.GetValue(j);

                            if (v >= -AbsoluteTolerance)
                                continue;

                            if (v < value)
                            {
                                index = j;
                                value = v;
                            }

                            break;

                        case SimplexVariableStatus.BB:

                            v = cb.GetValue(j);

                            if (-v >= -AbsoluteTolerance)
                                continue;

                            if (-v < value)
                            {
                                index = j;
                                value = -v;
                            }
                            break;
                    }
                }
                // Flipping the winner's flag takes it out of every later scan that uses the same
                // resetMarked value.
                if (index >= 0)
                {
                    // eliminate column j from further search until
                    // it is pivoted into the basis.
                    marked[index] = !marked[index];
                    break;
                }

                // After a failed first pass, resetMarked flips so that the second pass sees only
                // columns set aside by earlier picks. The flip persists, so later calls start from
                // the new flag value.
                if (M == 1)
                {
                    break;
                }

                // no improving variable found for values of marked
                // start a new iteration in which these priorly eliminated
                // columns will also be caught
                resetMarked = !resetMarked;
            }
            return index;
        }

        /// <summary>
        /// Reports the signed violation x − bound: positive with BB for values above w, and
        /// negative with AB for values below b. It returns −1 with state O when nothing is
        /// infeasible.
        /// </summary>
        public virtual int SelectLeavingRow(Vector A, DenseVector w, DenseVector b, bool devex, out double value, out SimplexVariableStatus newState) {
            var solution = new PricingCandidate() { index = -1, state = SimplexVariableStatus.O };
            int n = A.Length;
            ScanViolations(A, w.StorageArray, b.StorageArray, devex, 0, n, solution);
            newState = solution.state;
            value = solution.inf;
            if (newState == SimplexVariableStatus.AB)
                value = -value;
            return solution.index;
        }

        /// <summary>
        /// Strict comparisons against the running maximum, which starts at 0, mean only positive
        /// violations count and ties go to the earlier index. In devex mode, a row with a nonzero
        /// bound on the violated side is skipped entirely. A value above w skips the lower check.
        /// For example, x = 5 with w = 3 gives 2 at BB.
        /// </summary>
        private void ScanViolations(Vector A, double[] w, double[] cb, bool devex, int j, int n, PricingCandidate solution) {
            // Overflows occur if A[j] is large and w[j] is huge.
            // Overflows also occur if A[j] is close to zero, since
            // then the value of alpha will be near epsilon.
            for (; j < n; j++)
            {
                double x = A.GetValue(j);

                // Check for numerical overflow
                double wj = w[j];
                if (Elementary.IsFinite(wj))
                {
                    double h = x - wj;

                    if (h > solution.inf)
                    {
                        if (devex && wj != 0)
                            continue;
                        solution.inf = h;
                        solution.index = j;
                        solution.state = SimplexVariableStatus.BB;
                        continue;
                    }
                }

                // Check for numerical overflow
                double cbj = cb[j];
                if (Elementary.IsFinite(cbj))
                {
                    double h = x - cbj;

                    // Written as h + inf < 0 so that a shortfall −h competes with the stored
                    // positive maximum; x = −1 with bound 0 gives inf = 1.
                    if (h + solution.inf < 0)
                    {
                        if (devex && cbj != 0)
                            continue;
                        solution.inf = -h;
                        solution.index = j;
                        solution.state = SimplexVariableStatus.AB;
                    }
                }
            }
        }
        #region Nested type: PricingCandidate

        /// <summary>
        /// weightedInf is unused here; subclasses rank candidates by it while inf keeps the raw
        /// violation.
        /// </summary>
        internal class PricingCandidate {
            public double weightedInf;
            public double inf;
            public int index;
            public SimplexVariableStatus state;
        }

        #endregion
    }
}
