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

        [Fact]
        public void SparseBasisSolveMapsEachRowToItsPivotPosition()
        {
            // B = [[0 0 2] [3 0 0] [0 4 0]] pivots its rows in a cycle; B x = (2, 3, 4) gives
            // x = (1, 1, 1) in any column order. The simplex basis solves sparse columns this way.
            var matrix = Matrix.CreateSparse(3, 3);
            matrix.BeginFill();
            matrix.SetValueAtFilling(3, 1, 0);
            matrix.SetValueAtFilling(4, 2, 1);
            matrix.SetValueAtFilling(2, 0, 2);
            var lu = (SparseSingularLUDecomposition)matrix.GetLUDecomposition(false);
            lu.Decompose(1.0);
            var b = Vector.CreateSparse(3, new[] { 0, 1, 2 }, new[] { 2.0, 3.0, 4.0 });
            var x = new double[3];
            lu.SolveSparse((ISparseVector<double>)b, x, new int[3]);
            Assert.Equal(new[] { 1.0, 1.0, 1.0 }, x);
        }

        [Fact]
        public void ActiveSetTakesTheRowThatBlocksTheStep()
        {
            // x, y >= 0 and x + y <= 2 (constraint 2). At (0, 0) a gradient (1, -2) presses x
            // against its lower bound only; from there the step (2, 1) meets the row after 2/3.
            var qp = new QuadraticProgram(Matrix.Create(new double[,] { { 2, 0 }, { 0, 2 } }));
            qp.AddVariable("x", -4);
            qp.AddVariable("y", -2);
            qp.AddLinearConstraint("c", Vector.Create(1.0, 1.0), ConstraintType.LessThanOrEqual, 2);
            var active = new ActiveSet(new QuadraticProgramData(qp));
            active.Init(Vector.Create(0.0, 0.0), Vector.Create(1.0, -2.0));
            Assert.Equal(1, active.ActiveCount);
            Assert.False(active.GreaterThanBound(0));
            active.Remove(0);

            int add;
            bool decreasing;
            double step = active.GetNextPosition(Vector.Create(0.0, 0.0), Vector.Create(2.0, 1.0), out add, out decreasing);
            Assert.Equal(2.0 / 3.0, step, 12);
            Assert.Equal(2, add);
            Assert.False(decreasing);
            active.Insert(add, decreasing);
            Assert.True(active.GreaterThanBound(0));
            Assert.Equal(2, active.Vector[0]);
            Assert.Equal(1, active.ColumnSpaceBasis[1, 0]);
        }

        [Fact]
        public void FactorizationPoolHandsOutACopyWhileTheFirstIsInUse()
        {
            // Two branch-and-bound nodes solved at once: the second gets a copy.
            var initial = new RevisedSimplex();
            var pool = new FactorizationPool(initial);
            Assert.Same(initial, pool.Take());
            var second = pool.Take();
            Assert.NotSame(initial, second);
        }
    }
}
