namespace Extreme
{
    using Extreme.Mathematics.LinearAlgebra;

    /// <summary>
    /// The ratio tests of the simplex method: the primal one picks the basic variable that leaves
    /// when a column enters, the dual one the column that enters when a row leaves.
    /// </summary>
    internal abstract class RatioTest
    {
        /// <summary>The simplex method whose vectors the tests read.</summary>
        protected RevisedSimplex simplexMethod;
        /// <summary>The smallest pivot used, and the absolute widening of the bounds.</summary>
        protected double absoluteTolerance = 1e-9;
        /// <summary>The widening of the bounds relative to their size.</summary>
        protected double relativeTolerance = 1e-9;

        protected RatioTest(RevisedSimplex linearProgram)
        {
            simplexMethod = linearProgram;
        }

        /// <summary>
        /// Primal ratio test for entering column <paramref name="i"/> (its transformed column is
        /// the program's brm): the position of the leaving basic variable, or -1 when the column
        /// reaches its other bound first.
        /// </summary>
        public abstract int PrimalTest(SimplexBasis basis, int i, out SimplexVariableStatus newState);

        /// <summary>
        /// Dual ratio test for a row leaving towards bound <paramref name="orientation"/>: the
        /// entering column, -1 when none limits the dual step (the program is infeasible), -2 on
        /// reduced costs of the wrong sign; <paramref name="ratio"/> is the dual step.
        /// </summary>
        public abstract int DualTest(SimplexBasis basis, SimplexVariableStatus orientation, double residual, DenseVector reducedCosts, SparseVector pivotRow, out double ratio);
    }
}
