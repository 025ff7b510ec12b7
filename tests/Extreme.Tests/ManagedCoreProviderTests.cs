using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra.Implementation;
using Xunit;

namespace Extreme.Tests
{
    public class ManagedCoreProviderTests
    {
        private static readonly double[,] values = { { 4, -2, 1 }, { 3, 6, -4 }, { 2, 1, 8 } };

        [Fact]
        public void TheManagedProviderIsRegisteredForTheDecompositions()
        {
            Assert.IsType<ManagedLapack>(CoreImplementations.Decompositions);
            Assert.NotNull(CoreImplementations.LinearAlgebra);
        }

        [Fact]
        public void LuDecompositionReproducesThePermutedMatrix()
        {
            var a = Matrix.Create(values);
            var lu = a.GetLUDecomposition();
            var l = lu.LowerTriangularFactor;
            var u = lu.UpperTriangularFactor;
            var pa = Matrix.Create(values);
            var p = lu.RowPermutation;
            for (int i = 0; i < 3; i++)
                for (int j = 0; j < 3; j++)
                {
                    double sum = 0;
                    for (int k = 0; k < 3; k++) sum += l[i, k] * u[k, j];
                    Assert.Equal(values[p[i], j], sum, 12);
                }
        }

        [Fact]
        public void QrDecompositionReproducesTheMatrix()
        {
            var qr = Matrix.Create(values).GetQRDecomposition();
            var q = qr.OrthogonalFactor;
            var r = qr.UpperTriangularFactor;
            for (int i = 0; i < 3; i++)
                for (int j = 0; j < 3; j++)
                {
                    double sum = 0;
                    for (int k = 0; k < 3; k++) sum += q[i, k] * r[k, j];
                    Assert.Equal(values[i, j], sum, 12);
                }
        }

        [Fact]
        public void SymmetricEigenvalueDecompositionReproducesTheMatrix()
        {
            var s = Matrix.CreateSymmetric(3, new double[] { 2, -1, 0, -1, 2, -1, 0, -1, 2 }, MatrixTriangle.Lower);
            var eig = s.GetEigenvalueDecomposition();
            var lambda = eig.RealEigenvalues;
            var v = eig.RealEigenvectors;
            for (int i = 0; i < 3; i++)
                for (int j = 0; j < 3; j++)
                {
                    double sum = 0;
                    for (int k = 0; k < 3; k++) sum += v[i, k] * lambda[k] * v[j, k];
                    Assert.Equal(s[i, j], sum, 12);
                }
        }

        [Fact]
        public void SingularValueDecompositionThroughTheProviderReproducesTheMatrix()
        {
            var a = new Array2D<double>(3, 3);
            for (int i = 0; i < 3; i++)
                for (int j = 0; j < 3; j++)
                    a[i, j] = values[i, j];
            var s = new Array1D<double>(3);
            var u = new Array2D<double>(3, 3);
            var vt = new Array2D<double>(3, 3);
            CoreImplementations.Decompositions.SingularValueDecompose('A', 3, 3, a, s, u, vt, out int info);
            Assert.Equal(0, info);
            for (int i = 0; i < 3; i++)
                for (int j = 0; j < 3; j++)
                {
                    double sum = 0;
                    for (int k = 0; k < 3; k++) sum += u[i, k] * s[k] * vt[k, j];
                    Assert.Equal(values[i, j], sum, 12);
                }
        }
    }
}
