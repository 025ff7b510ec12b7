using System.ComponentModel;
using System;
using Extreme.Mathematics;
using Extreme.Mathematics.Algorithms;
using Extreme.Mathematics.EquationSolvers;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Statistics;
using Xunit;

namespace Extreme.Tests
{
    public class RegressionLeastSquaresTests
    {
        // y = {1, 3, 2, 5} on x = {0, 1, 2, 3}: x̄ = 1.5, ȳ = 2.75, Sxy = 5.5, Sxx = 5, so the slope
        // is 1.1 and the intercept 2.75 - 1.1 * 1.5 = 1.1.
        private static readonly double[] X = { 0, 1, 2, 3 };
        private static readonly double[] Y = { 1, 3, 2, 5 };

        [Fact]
        public void RegressionModelRefusesWithoutALicence()
        {
            Assert.Throws<LicenseException>(() => new LinearRegressionModel(Vector.Create(Y), Matrix.Create(4, 1, X, MatrixElementOrder.ColumnMajor)));
        }

        [Fact]
        public void FullRankFitSolvesTheTrimmedTriangleOfQR()
        {
            // The full-rank path of the regression: b = R₁⁻¹ (Qᵀy)₁.
            var design = Matrix.Create(new double[,] { { 1, 0 }, { 1, 1 }, { 1, 2 }, { 1, 3 } });
            var qr = design.GetQRDecomposition();
            Assert.Equal(2, qr.Rank(1e-14));
            var qty = qr.OrthogonalFactor.MultiplyTranspose(Vector.Create(Y));
            var r1 = qr.TrimmedUpperTriangularFactor;
            Assert.Equal(2, r1.RowCount);
            var b = r1.Solve(Vector.Create(qty[0], qty[1]));
            Assert.Equal(1.1, b[0], 12);
            Assert.Equal(1.1, b[1], 12);
        }

        [Fact]
        public void RankDeficientFitTakesTheMinimumNormSolution()
        {
            // x entered twice: the singular value decomposition has rank 2, and the minimum-norm
            // solution shares the slope 1.1 equally between the two copies.
            var design = Matrix.Create(new double[,] { { 1, 0, 0 }, { 1, 1, 1 }, { 1, 2, 2 }, { 1, 3, 3 } });
            var svd = design.GetSingularValueDecomposition(SingularValueDecompositionFactors.All, false);
            Assert.Equal(2, svd.Rank());
            Assert.True(svd.SingularValues[0] >= svd.SingularValues[1]);
            var b = svd.Solve(Vector.Create(Y));
            Assert.Equal(1.1, b[0], 10);
            Assert.Equal(0.55, b[1], 10);
            Assert.Equal(0.55, b[2], 10);
        }
    
        [Fact]
        public void LogisticScoreEquationsSolvedByDogleg()
        {
            // The binary logistic fit solves Xᵀ(p - y) = 0 with Jacobian XᵀWX, W = p(1 - p). With
            // one 0/1 predictor the estimates are the group log-odds: 1 of 4 at x = 0 gives
            // ln(1/3), 3 of 4 at x = 1 gives ln 3, so the slope is 2 ln 3.
            var design = Matrix.Create(new double[,] { { 1, 0 }, { 1, 0 }, { 1, 0 }, { 1, 0 }, { 1, 1 }, { 1, 1 }, { 1, 1 }, { 1, 1 } });
            var y = Vector.Create(1.0, 0, 0, 0, 1, 1, 1, 0);
            var p = Vector.Create(8);
            var solver = new DoglegSystemSolver();
            solver.TargetFunction = (x, result) =>
            {
                for (int i = 0; i < 8; i++)
                    p[i] = 1 / (1 + Math.Exp(-(x[0] + design[i, 1] * x[1])));
                return design.MultiplyTranspose(p - y);
            };
            solver.JacobianFunction = (x, result) =>
            {
                var information = Matrix.CreateSymmetric(2);
                for (int i = 0; i < 8; i++)
                    information.AddOuterProduct(p[i] * (1 - p[i]), design.GetRow(i));
                return information;
            };
            solver.InitialGuess = Vector.Create(0.5, 0.5);
            var estimate = solver.Solve();
            Assert.Equal(AlgorithmStatus.Converged, solver.Status);
            Assert.Equal(-Math.Log(3), estimate[0], 8);
            Assert.Equal(2 * Math.Log(3), estimate[1], 8);
        }
    }
}
