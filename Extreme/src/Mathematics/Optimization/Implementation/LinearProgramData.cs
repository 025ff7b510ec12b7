using Extreme.Mathematics.Optimization;

namespace Extreme
{
    /// <summary>
    /// The data of a linear program as the solvers use it (see <see cref="WR"/>), created from
    /// its sizes and arrays or from a <see cref="LinearProgram"/>.
    /// </summary>
    internal class LinearProgramData : LinearProgramModel
    {
        /// <summary>
        /// The arrays hold the columns first, then one slack per constraint.
        /// </summary>
        internal LinearProgramData(int variableCount, int constraintCount, double[] objectiveCoefficients, double[] lowerBounds, double[] upperBounds)
            : base(constraintCount, variableCount, objectiveCoefficients, lowerBounds, upperBounds)
        {
        }

        internal LinearProgramData(LinearProgram program)
            : base(program)
        {
        }
    }
}
