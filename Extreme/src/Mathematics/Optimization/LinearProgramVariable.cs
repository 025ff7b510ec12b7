namespace Extreme.Mathematics.Optimization {
    using System.Diagnostics;

    /// <summary>
    /// Represents a variable in a linear program.
    /// </summary>
    [DebuggerDisplay("{Name}, {LowerBound} <= x{this.position} <= {UpperBound}")]
    public class LinearProgramVariable : DecisionVariable {
        double cost;

        internal LinearProgramVariable(string name)
            : base(name) {
            // New variables start nonnegative. Only the lower bound is set here.
            LowerBound = 0;
        }

        /// <summary>
        /// Gets or sets the cost of the variable, that is, the coefficient of the
        /// variable in the objective function of the linear program.
        /// </summary>
        public double Cost {
            get { return cost; }
            set { cost = value; }
        }

    }
}
