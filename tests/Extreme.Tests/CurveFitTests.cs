using System;
using Extreme.Mathematics;
using Extreme.Mathematics.Curves;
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
}
