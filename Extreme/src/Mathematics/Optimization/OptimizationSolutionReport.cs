namespace Extreme.Mathematics.Optimization {
    using Extreme.Mathematics;

    /// <summary>
    /// Represents solution information about an optimization problem.
    /// </summary>
    public class OptimizationSolutionReport : SolutionReport<Vector> {
        /// <summary>
        /// Must be set to NaN by the solver when no solution is obtained, as the documented
        /// contract requires.
        /// </summary>
        double optimalValue;
        OptimizationModelStatus modelStatus;

        /// <summary>
        /// Initializes a new instance of the <see cref="OptimizationSolutionReport"/> class.
        /// </summary>
        public OptimizationSolutionReport() { }

        /// <summary>
        /// Gets the optimal value of the objective function that has been obtained.
        /// </summary>
        /// <value>The optimal value that has been obtained, or <c>double.NaN</c> if no
        /// solution was obtained.</value>
        public double OptimalValue {
            get { return optimalValue; }
            internal set { optimalValue = value; }
        }

        /// <summary>
        /// Gets the status of the optimization model that has been solved.
        /// </summary>
        public OptimizationModelStatus ModelStatus {
            get { return modelStatus; }
            internal set { modelStatus = value; }
        }

    }
}
