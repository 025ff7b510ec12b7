namespace Extreme.Mathematics.Optimization
{
    /// <summary>
    /// A variable of an optimization model: a named value, with bounds, that the solver chooses.
    /// </summary>
    public class DecisionVariable : OptimizationModelEntity
    {
        internal DecisionVariable(string name)
            : base(name) { }

        /// <summary>
        /// Gets whether the variable must take an integer value.
        /// </summary>
        public bool IsInteger { get; internal set; }
    }
}
