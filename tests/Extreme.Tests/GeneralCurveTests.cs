using System;
using Extreme.Mathematics;
using Extreme.Mathematics.Curves;
using Xunit;

public class GeneralCurveTests
{
    [Fact]
    public void CurveFromAFunctionDifferentiatesIntegratesAndFindsARoot()
    {
        // x^2 - 2x - 3 = (x - 3)(x + 1): slope 2x - 2, integral over [0, 3] = 9 - 9 - 9 = -9;
        // Newton from 0 steps to -1.5 and converges to the root -1.
        var curve = new GeneralCurve(x => x * x - 2 * x - 3);
        Assert.Equal(4.0, curve.SlopeAt(3), 8);
        Assert.Equal(-9.0, curve.Integral(0, 3), 10);
        Assert.Equal(new[] { -1.0 }, curve.FindRoots(), new Tolerance(1e-10));
        Assert.Equal(Math.Cos(1), FunctionMath.Derivative(Math.Sin, 1), 9);
    }

    private sealed class Tolerance : System.Collections.Generic.IEqualityComparer<double>
    {
        private readonly double tolerance;
        public Tolerance(double tolerance) { this.tolerance = tolerance; }
        public bool Equals(double x, double y) { return Math.Abs(x - y) <= tolerance; }
        public int GetHashCode(double x) { return 0; }
    }
}
