using System;
using Extreme.Mathematics;
using Extreme.Mathematics.Curves;
using Extreme.Mathematics.Curves.Nonlinear;
using Xunit;

public class CurveFitTests
{
    [Fact]
    public void PolynomialAndChebyshevSeriesValues()
    {
        // 1 - 3x + 2x^2 at 2: 1 - 6 + 8 = 3, slope -3 + 8 = 5.
        var polynomial = new Polynomial(1, -3, 2);
        Assert.Equal(3.0, polynomial.ValueAt(2), 12);
        Assert.Equal(5.0, polynomial.SlopeAt(2), 12);
        // {2, 1, 0.5} at 0.5: 2/2 + 1 * T1 + 0.5 * T2 = 1 + 0.5 + 0.5 * (2 * 0.25 - 1) = 1.25.
        Assert.Equal(1.25, new ChebyshevSeries(new double[] { 2, 1, 0.5 }).ValueAt(0.5), 12);
    }

    [Fact]
    public void LinearCurveFitterFitsALineByLeastSquares()
    {
        // x = 0..3, y = {1, 3, 4, 8}: Sxy = 11, Sxx = 5, slope 2.2, intercept 4 - 3.3 = 0.7;
        // residuals {0.3, 0.1, -1.1, 0.7} give SSE 1.8 and s = sqrt(1.8 / 2).
        var fitter = new LinearCurveFitter();
        fitter.Curve = new Polynomial(new double[2]);
        fitter.XValues = Vector.Create(0.0, 1, 2, 3);
        fitter.YValues = Vector.Create(1.0, 3, 4, 8);
        fitter.Fit();
        Assert.Equal(0.7, fitter.BestFitParameters[0], 10);
        Assert.Equal(2.2, fitter.BestFitParameters[1], 10);
        Assert.Equal(Math.Sqrt(0.9), fitter.StandardError, 10);
    }

    [Fact]
    public void ChebyshevConstantIntegralAndTwoPointLines()
    {
        // The constant series {4} has the value 4/2 = 2, so its integral over [0, 1] is 2.
        Assert.Equal(2.0, new ChebyshevSeries(new double[] { 4 }).Integral(0, 1), 12);
#pragma warning disable 618
        // Through (0, 2) and (1, 2): a horizontal line at 2; through (0, 1) and (1, 3): slope 2.
        Assert.Equal(2.0, new Line(0, 2, 1, 2).ValueAt(5), 12);
        Assert.Equal(2.0, new Line(new Point(0, 1), new Point(1, 3)).Slope, 12);
#pragma warning restore 618
    }

    [Fact]
    public void WeightFunctionIsReappliedToNewData()
    {
        // Weights 1/(1 + x) follow the x values; a refit on new data must match a fresh fitter.
        Func<double, double, double> weight = (x, y) => 1 / (1 + x);
        var fitter = new LinearCurveFitter();
        fitter.Curve = new Polynomial(new double[2]);
        fitter.WeightFunction = weight;
        fitter.XValues = Vector.Create(0.0, 1, 2, 3);
        fitter.YValues = Vector.Create(1.0, 3, 4, 8);
        fitter.Fit();
        fitter.XValues = Vector.Create(5.0, 7, 9, 11);
        fitter.YValues = Vector.Create(2.0, 1, 7, 6);
        fitter.Fit();
        var fresh = new LinearCurveFitter();
        fresh.Curve = new Polynomial(new double[2]);
        fresh.WeightFunction = weight;
        fresh.XValues = Vector.Create(5.0, 7, 9, 11);
        fresh.YValues = Vector.Create(2.0, 1, 7, 6);
        fresh.Fit();
        Assert.Equal(fresh.BestFitParameters[0], fitter.BestFitParameters[0], 10);
        Assert.Equal(fresh.BestFitParameters[1], fitter.BestFitParameters[1], 10);
    }

    [Fact]
    public void NonlinearCurveSlopesAndParameterDerivatives()
    {
        // 4PL with a = 0, b = 2, c = 4, n = 1 is 2x/(4 + x): its slope at 0 is (b - a)/c = 0.5.
        var logistic = new FourParameterLogisticCurve();
        logistic.Parameters[0] = 0; logistic.Parameters[1] = 2; logistic.Parameters[2] = 4; logistic.Parameters[3] = 1;
        Assert.Equal(0.5, logistic.SlopeAt(0), 12);

        // Lorentz with offset 0.5, center 1, width 2, area 3 at x = 2.5: D = 4 * 1.5^2 + 4 = 13, so
        // d/dcenter = (2A/pi) 8 c (x - b)/D^2 and d/dwidth = (2A/pi)(4 (x - b)^2 - c^2)/D^2.
        var lorentz = new LorentzCurve();
        lorentz.Parameters[0] = 0.5; lorentz.Parameters[1] = 1; lorentz.Parameters[2] = 2; lorentz.Parameters[3] = 3;
        var derivatives = new Extreme.Mathematics.LinearAlgebra.DenseVector(4);
        lorentz.FillPartialDerivatives(2.5, derivatives);
        Assert.Equal(6 / Math.PI * 24 / 169, derivatives[1], 12);
        Assert.Equal(6 / Math.PI * 5 / 169, derivatives[2], 12);

        // The forward-difference step must move a large negative parameter: d/doffset is 1.
        lorentz.Parameters[0] = -1e9;
        lorentz.FillNumericalPartialDerivatives(2.5, derivatives);
        Assert.Equal(1.0, derivatives[0], 6);
    }

    [Fact]
    public void LogisticCurveHasNoValueBelowZero()
    {
        // 2x/(4 + x) is 1 at its center x = 4, and is not defined for a negative dose.
        var logistic = new FourParameterLogisticCurve();
        logistic.Parameters[0] = 0; logistic.Parameters[1] = 2; logistic.Parameters[2] = 4; logistic.Parameters[3] = 1;
        Assert.Equal(1.0, logistic.ValueAt(4), 12);
        Assert.True(double.IsNaN(logistic.ValueAt(-1)));
    }
}
