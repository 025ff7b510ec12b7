using Extreme.Mathematics;
using Extreme.Mathematics.Optimization;
using Xunit;

namespace Extreme.Tests
{
    public class LinearProgramTests
    {
        [Fact]
        public void MaximumOfTwoVariablesUnderThreeConstraints()
        {
            // max 3x + 2y s.t. x + y <= 4, x + 3y <= 6, x, y >= 0: optimum 12 at (4, 0).
            var lp = new LinearProgram();
            lp.ExtremumType = ExtremumType.Maximum;
            lp.AddVariable("x", 3);
            lp.AddVariable("y", 2);
            lp.AddLinearConstraint("c1", Vector.Create(1.0, 1.0), ConstraintType.LessThanOrEqual, 4);
            lp.AddLinearConstraint("c2", Vector.Create(1.0, 3.0), ConstraintType.LessThanOrEqual, 6);
            double[] x = lp.Solve().ToArray();
            Assert.Equal(OptimizationModelStatus.Optimal, lp.Status);
            Assert.Equal(4, (int)lp.Status);
            Assert.Equal(12, lp.OptimalValue, 9);
            Assert.Equal(4, x[0], 9);
            Assert.Equal(0, x[1], 9);
        }

        [Fact]
        public void BoundedFlowThroughAnEqualityRow()
        {
            // Flow on arc 1 (capacity 3) must pass on over arc 2 (capacity 5): at most 3 arrives.
            var lp = new LinearProgram();
            lp.ExtremumType = ExtremumType.Maximum;
            lp.AddVariable("a1", 0, 0, 3);
            lp.AddVariable("a2", 1, 0, 5);
            lp.AddLinearConstraint("n", Vector.Create(1.0, -1.0), (ConstraintType)2, 0);
            double[] x = lp.Solve().ToArray();
            Assert.Equal(OptimizationModelStatus.Optimal, lp.Status);
            Assert.Equal(3, lp.OptimalValue, 9);
            Assert.Equal(3, x[0], 9);
        }

        [Fact]
        public void MinimumOfAFreeVariableAtItsGreaterThanRow()
        {
            var lp = new LinearProgram();
            lp.AddVariable("x", 1, double.NegativeInfinity, double.PositiveInfinity);
            lp.AddLinearConstraint("c", Vector.Create(1.0), ConstraintType.GreaterThanOrEqual, -3);
            Assert.Equal(-3, lp.Solve()[0], 9);
            Assert.Equal(-3, lp.OptimalValue, 9);
        }

        [Fact]
        public void ContradictoryRowsAreInfeasible()
        {
            var lp = new LinearProgram();
            lp.AddVariable("x", 1);
            lp.AddVariable("y", 1);
            lp.AddLinearConstraint("c1", Vector.Create(1.0, 1.0), ConstraintType.LessThanOrEqual, 1);
            lp.AddLinearConstraint("c2", Vector.Create(1.0, 1.0), ConstraintType.GreaterThanOrEqual, 2);
            Assert.True(double.IsNaN(lp.Solve()[0]));
            Assert.Equal(OptimizationModelStatus.Infeasible, lp.Status);
        }

        [Fact]
        public void ObjectiveWithoutLimitIsUnbounded()
        {
            var lp = new LinearProgram();
            lp.ExtremumType = ExtremumType.Maximum;
            lp.AddVariable("x", 1);
            lp.AddVariable("y", 0);
            lp.AddLinearConstraint("c", Vector.Create(1.0, -1.0), ConstraintType.LessThanOrEqual, 1);
            lp.Solve();
            Assert.Equal(OptimizationModelStatus.Unbounded, lp.Status);
            Assert.True(double.IsNaN(lp.OptimalValue));
        }
    }
}
