namespace Extreme.Mathematics.Optimization
{
    /// <summary>
    /// A quadratic program: a linear program whose objective also has the quadratic term
    /// 1/2 x'Qx. The QP solvers (DualActiveSetQuadraticProgramSolver) take it; <see cref="LinearProgram.Solve"/> does not see Q.
    /// </summary>
    internal class QuadraticProgram : LinearProgram
    {
        readonly Matrix quadraticTerms;

        /// <summary>
        /// Creates a quadratic program with the given matrix Q of the quadratic term.
        /// </summary>
        public QuadraticProgram(Matrix quadraticTerms)
        {
            this.quadraticTerms = quadraticTerms;
        }

        /// <summary>
        /// Gets the matrix Q of the quadratic term 1/2 x'Qx of the objective.
        /// </summary>
        public Matrix QuadraticTerms
        {
            get { return quadraticTerms; }
        }
    }
}
