/*
 * Extends the optimization solution report with a point vector, publicly readable through O and
 * internally settable.
 */
namespace Extreme {
    using Extreme.Mathematics;

    class LinearProgramSolutionReport : Extreme.Mathematics.Optimization.OptimizationSolutionReport {
        Vector point;

        public Vector O
        {
            get { return point; }
            internal set { point = value; }
        }
    }
}
