using Extreme.Mathematics;
using Extreme.Mathematics.Optimization;

namespace Extreme
{
    /// <summary>
    /// Holds the data of a quadratic program, extending the linear program data with the quadratic terms.
    /// </summary>
    internal class QuadraticProgramData : LinearProgramData
    {
        /// <summary>
        /// Quadratic part of the objective, set only when built from a program.
        /// </summary>
        internal Matrix QuadraticTerms;

        /// <summary>
        /// This constructor leaves QuadraticTerms null until it is assigned.
        /// </summary>
        internal QuadraticProgramData(int variableCount, int constraintCount, double[] objectiveCoefficients, double[] lowerBounds, double[] upperBounds)
            : base(variableCount, constraintCount, objectiveCoefficients, lowerBounds, upperBounds)
        {
        }

        /// <summary>
        /// The cast picks the base constructor that copies the linear data.
        /// </summary>
        internal QuadraticProgramData(QuadraticProgram program)
            : base((LinearProgram)program)
        {
            this.QuadraticTerms = program.QuadraticTerms;
        }
    }
}
