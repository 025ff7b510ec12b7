using Extreme.Mathematics;
using Extreme.Mathematics.Optimization;
using Xunit;

namespace Extreme.Tests
{
    public class SimplexEngineTests
    {
        [Fact]
        public void GreaterThanRowsAreMetAtTheCheapestVertex()
        {
            // min 2x + 3y s.t. x + y >= 4, x + 3y >= 6, 2x + y <= 10, x, y >= 0.
            // The slack basis violates both >= rows; the optimum is where they meet: (3, 1), 9.
            var lp = new LinearProgram();
            lp.AddVariable("x", 2);
            lp.AddVariable("y", 3);
            lp.AddLinearConstraint("a", Vector.Create(1.0, 1.0), ConstraintType.GreaterThanOrEqual, 4);
            lp.AddLinearConstraint("b", Vector.Create(1.0, 3.0), ConstraintType.GreaterThanOrEqual, 6);
            lp.AddLinearConstraint("c", Vector.Create(2.0, 1.0), ConstraintType.LessThanOrEqual, 10);
            Vector x = lp.Solve();
            Assert.Equal(OptimizationModelStatus.Optimal, lp.Status);
            Assert.Equal(9, lp.OptimalValue, 9);
            Assert.Equal(3, x[0], 9);
            Assert.Equal(1, x[1], 9);
        }

        [Fact]
        public void RowsNoPointMeetsAreInfeasible()
        {
            // x + y <= 1 caps x + 2y at 2, so x + 2y >= 3 cannot hold.
            var lp = new LinearProgram();
            lp.AddVariable("x", 1);
            lp.AddVariable("y", 1);
            lp.AddLinearConstraint("a", Vector.Create(1.0, 1.0), ConstraintType.LessThanOrEqual, 1);
            lp.AddLinearConstraint("b", Vector.Create(1.0, 2.0), ConstraintType.GreaterThanOrEqual, 3);
            Assert.True(double.IsNaN(lp.Solve()[0]));
            Assert.Equal(OptimizationModelStatus.Infeasible, lp.Status);
        }

        [Fact]
        public void AnOpenDirectionOfDescentIsUnbounded()
        {
            // min -x - y with |x - y| <= 1: x = y = t descends without end.
            var lp = new LinearProgram();
            lp.AddVariable("x", -1);
            lp.AddVariable("y", -1);
            lp.AddLinearConstraint("a", Vector.Create(1.0, -1.0), ConstraintType.LessThanOrEqual, 1);
            lp.AddLinearConstraint("b", Vector.Create(-1.0, 1.0), ConstraintType.LessThanOrEqual, 1);
            lp.Solve();
            Assert.Equal(OptimizationModelStatus.Unbounded, lp.Status);
        }
    }
}
