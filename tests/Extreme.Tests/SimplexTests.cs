using Extreme.Mathematics;
using Extreme.Mathematics.Optimization;
using Xunit;

namespace Extreme.Tests
{
    public class SimplexTests
    {
        [Fact]
        public void TwoVariablesUnderThreeConstraintsReachTheVertexOptimum()
        {
            // max 3x + 5y s.t. x <= 4, 2y <= 12, 3x + 2y <= 18: the optimum is 36 at (2, 6).
            // The first two rows are singleton rows that presolving turns into bounds.
            var lp = new LinearProgram();
            lp.ExtremumType = ExtremumType.Maximum;
            lp.AddVariable("x", 3);
            lp.AddVariable("y", 5);
            lp.AddLinearConstraint("c1", Vector.Create(1.0, 0.0), ConstraintType.LessThanOrEqual, 4);
            lp.AddLinearConstraint("c2", Vector.Create(0.0, 2.0), ConstraintType.LessThanOrEqual, 12);
            lp.AddLinearConstraint("c3", Vector.Create(3.0, 2.0), ConstraintType.LessThanOrEqual, 18);
            double[] x = lp.Solve().ToArray();
            Assert.Equal(OptimizationModelStatus.Optimal, lp.Status);
            Assert.Equal(36, lp.OptimalValue, 9);
            Assert.Equal(2, x[0], 9);
            Assert.Equal(6, x[1], 9);
        }

        [Fact]
        public void PresolveFixesForcedAndFixedColumnsAndMapsThemBack()
        {
            // max x + 2y + 3z + 4w + v s.t. x + y + v <= 5.5, z + w <= 0, z, w >= 0, v = 1.5:
            // the row z + w <= 0 forces z = w = 0, v is fixed, and the rest is
            // max x + 2y s.t. x + y <= 4, giving y = 4 and 8 + 1.5 = 9.5 in all.
            var lp = new LinearProgram();
            lp.ExtremumType = ExtremumType.Maximum;
            lp.AddVariable("x", 1);
            lp.AddVariable("y", 2);
            lp.AddVariable("z", 3);
            lp.AddVariable("w", 4);
            lp.AddVariable("v", 1, 1.5, 1.5);
            lp.AddLinearConstraint("a", Vector.Create(1.0, 1.0, 0.0, 0.0, 1.0), ConstraintType.LessThanOrEqual, 5.5);
            lp.AddLinearConstraint("b", Vector.Create(0.0, 0.0, 1.0, 1.0, 0.0), ConstraintType.LessThanOrEqual, 0);
            double[] x = lp.Solve().ToArray();
            Assert.Equal(OptimizationModelStatus.Optimal, lp.Status);
            Assert.Equal(9.5, lp.OptimalValue, 9);
            Assert.Equal(new[] { 0.0, 4.0, 0.0, 0.0, 1.5 }, x);
        }

        [Fact]
        public void AnEmptyRowThatExcludesZeroMakesTheProgramInfeasible()
        {
            var lp = new LinearProgram();
            lp.AddVariable("x", 1);
            lp.AddLinearConstraint("c", Vector.Create(0.0), ConstraintType.GreaterThanOrEqual, 1);
            Assert.True(double.IsNaN(lp.Solve()[0]));
            Assert.Equal(OptimizationModelStatus.Infeasible, lp.Status);
        }

        [Fact]
        public void DualActiveSetQuadraticProgramProjectsOntoTheBindingRow()
        {
            // min (x - 2)^2 + (y - 1)^2 = 1/2 x'(2I)x - 4x - 2y + 5 s.t. x + y <= 2, x, y >= 0:
            // the free minimum (2, 1) lies outside, so the optimum is its projection (1.5, 0.5)
            // on x + y = 2, where 1/2 x'Qx + c'x = 2.5 - 7 = -4.5.
            var qp = new QuadraticProgram(Matrix.Create(new double[,] { { 2, 0 }, { 0, 2 } }));
            qp.AddVariable("x", -4);
            qp.AddVariable("y", -2);
            qp.AddLinearConstraint("c", Vector.Create(1.0, 1.0), ConstraintType.LessThanOrEqual, 2);
            var solver = new DualActiveSetQuadraticProgramSolver(qp);
            solver.BB();
            var report = (OptimizationSolutionReport)solver.SolutionReport;
            Assert.Equal(OptimizationModelStatus.Optimal, report.ModelStatus);
            Assert.Equal(1.5, report.Result[0], 9);
            Assert.Equal(0.5, report.Result[1], 9);
            Assert.Equal(-4.5, report.OptimalValue, 9);
        }

        [Fact]
        public void DualActiveSetQuadraticProgramReportsMultipliersAndInfeasibleRows()
        {
            // At (1.5, 0.5) the gradient of (x - 2)^2 + (y - 1)^2 is (-1, -1): the row x + y <= 2
            // carries a multiplier of 1.
            var qp = new QuadraticProgram(Matrix.Create(new double[,] { { 2, 0 }, { 0, 2 } }));
            qp.AddVariable("x", -4);
            qp.AddVariable("y", -2);
            qp.AddLinearConstraint("c", Vector.Create(1.0, 1.0), ConstraintType.LessThanOrEqual, 2);
            var solver = new DualActiveSetQuadraticProgramSolver(qp);
            solver.BB();
            Assert.Equal(1.0, solver.O[0], 9);

            // x + y <= 1 and x + y >= 3 cannot both hold.
            var infeasible = new QuadraticProgram(Matrix.Create(new double[,] { { 2, 0 }, { 0, 2 } }));
            infeasible.AddVariable("x", -4);
            infeasible.AddVariable("y", -2);
            infeasible.AddLinearConstraint("c", Vector.Create(1.0, 1.0), ConstraintType.LessThanOrEqual, 1);
            infeasible.AddLinearConstraint("d", Vector.Create(1.0, 1.0), ConstraintType.GreaterThanOrEqual, 3);
            solver = new DualActiveSetQuadraticProgramSolver(infeasible);
            solver.BB();
            Assert.Equal(OptimizationModelStatus.Infeasible, ((OptimizationSolutionReport)solver.SolutionReport).ModelStatus);
        }

        [Fact]
        public void DualActiveSetQuadraticProgramKeepsTheVariablesInTheirBounds()
        {
            // min (x - 2)^2 + (y - 1)^2 with 0 <= x <= 1, 0 <= y <= 0.5: the free minimum (2, 1)
            // lies outside the box, so the optimum is the corner (1, 0.5), where 1/2 x'Qx + c'x
            // = 1.25 - 5 = -3.75.
            var qp = new QuadraticProgram(Matrix.Create(new double[,] { { 2, 0 }, { 0, 2 } }));
            qp.AddVariable("x", -4, 0, 1);
            qp.AddVariable("y", -2, 0, 0.5);
            var solver = new DualActiveSetQuadraticProgramSolver(qp);
            solver.BB();
            var report = (OptimizationSolutionReport)solver.SolutionReport;
            Assert.Equal(1, report.Result[0], 9);
            Assert.Equal(0.5, report.Result[1], 9);
            Assert.Equal(-3.75, report.OptimalValue, 9);
        }

        [Fact]
        public void DualActiveSetQuadraticProgramReachesAVertexOfTwoConstraints()
        {
            // min 5x^2 + 6xy + 3y^2 - 9x - y with x <= -2, y >= 1 and x + 2y <= -2: on the way
            // both variables and the row are active at once; the optimum is (-4, 1) on y = 1 and
            // the row, where the objective is 80 - 24 + 3 + 36 - 1 = 94.
            var qp = new QuadraticProgram(Matrix.Create(new double[,] { { 10, 6 }, { 6, 6 } }));
            qp.AddVariable("x", -9, double.NegativeInfinity, -2);
            qp.AddVariable("y", -1, 1, double.PositiveInfinity);
            qp.AddLinearConstraint("c", Vector.Create(1.0, 2.0), ConstraintType.LessThanOrEqual, -2);
            var solver = new DualActiveSetQuadraticProgramSolver(qp);
            solver.BB();
            var report = (OptimizationSolutionReport)solver.SolutionReport;
            Assert.Equal(OptimizationModelStatus.Optimal, report.ModelStatus);
            Assert.Equal(-4, report.Result[0], 9);
            Assert.Equal(1, report.Result[1], 9);
            Assert.Equal(94, report.OptimalValue, 9);
        }

        [Fact]
        public void DualActiveSetQuadraticProgramReportsARowAgainstABoundInfeasible()
        {
            // x <= 1 and the row x >= 2 cannot both hold: their normals are opposite, so only
            // rounding in the other multipliers' directions could make one give way.
            var qp = new QuadraticProgram(Matrix.Create(new double[,] { { 2, 1, 0 }, { 1, 2, -1 }, { 0, -1, 2 } }));
            qp.AddVariable("x", 0, 0, 1);
            qp.AddVariable("y", 0, 1, double.PositiveInfinity);
            qp.AddVariable("z", 0, double.NegativeInfinity, 1);
            qp.AddLinearConstraint("c", Vector.Create(1.0, 0.0, 0.0), ConstraintType.GreaterThanOrEqual, 2);
            var solver = new DualActiveSetQuadraticProgramSolver(qp);
            solver.BB();
            Assert.Equal(OptimizationModelStatus.Infeasible, ((OptimizationSolutionReport)solver.SolutionReport).ModelStatus);
        }

        [Fact]
        public void PowerOfTwoScalingOfTheModelIsUndoneWithTheSolution()
        {
            // A = [4 1; 2 16]: every row spreads less than the tightest column (ratio 2), so the
            // columns are scaled first, by 4 and 16, giving [1 1/16; 1/2 1]; the row maxima are
            // then 1. The costs (8, 32) are divided by the column factors, and a scaled solution
            // (4, 16) maps back to (1, 1).
            var matrix = Matrix.CreateSparse(2, 2);
            matrix.BeginFill();
            matrix.SetValueAtFilling(4, 0, 0);
            matrix.SetValueAtFilling(2, 1, 0);
            matrix.SetValueAtFilling(1, 0, 1);
            matrix.SetValueAtFilling(16, 1, 1);
            double inf = double.PositiveInfinity;
            var model = new SparseLinearModel(matrix, new double[] { 8, 32, 0, 0 },
                new double[] { 0, 0, -10, -20 }, new double[] { inf, inf, inf, inf });
            var scaling = new LinearProgramScaling(model);
            scaling.Apply();
            Assert.Equal(new[] { 1.0, 0.5, 0.0625, 1.0 }, model.ConstraintMatrix.ToArray(MatrixElementOrder.ColumnMajor));
            Assert.Equal(2, model.ObjectiveFunction[0]);
            Assert.Equal(2, model.ObjectiveFunction[1]);
            model.SolutionValues[0] = 4;
            model.SolutionValues[1] = 16;
            scaling.Undo();
            Assert.Equal(new[] { 4.0, 2.0, 1.0, 16.0 }, model.ConstraintMatrix.ToArray(MatrixElementOrder.ColumnMajor));
            Assert.Equal(8, model.ObjectiveFunction[0]);
            Assert.Equal(1, model.SolutionValues[0]);
            Assert.Equal(1, model.SolutionValues[1]);
        }
    }
}
