namespace Extreme.Mathematics.Optimization
{
    /// <summary>
    /// A linear constraint of a linear program: the product of its coefficients with the
    /// variables lies between its lower and upper bound.
    /// </summary>
    public class LinearConstraint : OptimizationModelEntity
    {
        readonly Vector coefficients;

        internal LinearConstraint(string name, Vector coefficients, ConstraintType constraintType, double rightHandSide)
            : base(name)
        {
            this.coefficients = coefficients;
            LowerBound = constraintType == ConstraintType.LessThanOrEqual ? double.NegativeInfinity : rightHandSide;
            UpperBound = constraintType == ConstraintType.GreaterThanOrEqual ? double.PositiveInfinity : rightHandSide;
        }

        internal Vector Coefficients
        {
            get { return coefficients; }
        }
    }
}
