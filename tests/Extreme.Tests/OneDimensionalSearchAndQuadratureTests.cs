using System;
using Extreme.Mathematics;
using Extreme.Mathematics.Calculus;
using Extreme.Mathematics.Optimization;
using Xunit;

public class OneDimensionalSearchAndQuadratureTests
{
    [Fact]
    public void BrentFindsTheMinimumOfAParabola()
    {
        // (x - 2)^2 + 1 has its minimum 1 at x = 2.
        var brent = new BrentOptimizer();
        brent.ObjectiveFunction = x => (x - 2) * (x - 2) + 1;
        brent.FindBracket(0, 1);
        Assert.Equal(2.0, brent.FindExtremum(), 6);
        Assert.Equal(AlgorithmStatus.Converged, brent.Status);
        Assert.Equal(1.0, brent.ValueAtExtremum, 12);
    }

    [Fact]
    public void GoldenSectionFindsAMaximum()
    {
        // sin has its maximum 1 at pi/2; the bracket is searched from 0 and 1.
        var golden = new GoldenSectionOptimizer(ExtremumType.Maximum);
        golden.ObjectiveFunction = Math.Sin;
        Assert.Equal(Math.PI / 2, golden.FindExtremum(), 6);
        Assert.Equal(1.0, golden.ValueAtExtremum, 12);
    }

    [Fact]
    public void BrentWithDerivativesFindsTheMinimum()
    {
        // x^4 - 3x has its minimum where 4x^3 = 3.
        var brent = new BrentDerivativeOptimizer();
        brent.ObjectiveFunction = x => x * x * x * x - 3 * x;
        brent.DerivativeOfObjectiveFunction = x => 4 * x * x * x - 3;
        Assert.Equal(Math.Pow(0.75, 1.0 / 3), brent.FindExtremum(), 6);
    }

    [Fact]
    public void AdaptiveIntegratorIntegratesOnFiniteAndInfiniteIntervals()
    {
        var integrator = new AdaptiveIntegrator();
        Assert.Equal(1.0 / 3, integrator.Integrate(x => x * x, 0, 1), 14);
        // The Gaussian integral over the whole line is sqrt(pi); over [0, inf) half of it.
        Assert.Equal(Math.Sqrt(Math.PI), integrator.Integrate(x => Math.Exp(-x * x), double.NegativeInfinity, double.PositiveInfinity), 9);
        Assert.Equal(Math.Sqrt(Math.PI) / 2, integrator.Integrate(x => Math.Exp(-x * x), 0, double.PositiveInfinity), 9);
        // 1/x^2 on (-inf, -1] is 1.
        Assert.Equal(1.0, integrator.Integrate(x => 1 / (x * x), double.NegativeInfinity, -1), 9);
    }
}

public class AlgorithmToleranceTests
{
    [Fact]
    public void IntervalWithinRelativeToleranceScalesWithTheBounds()
    {
        // Relative: |2 (b - a)| <= (|a| + |b|) * tolerance.
        var algorithm = new BrentOptimizer();
        algorithm.ConvergenceCriterion = ConvergenceCriterion.WithinRelativeTolerance;
        algorithm.RelativeTolerance = 1e-3;
        Assert.True(Extreme.Mathematics.Algorithms.AlgorithmHelper.IsIntervalWithinTolerance(algorithm, 1000, 1000.5));
        Assert.False(Extreme.Mathematics.Algorithms.AlgorithmHelper.IsIntervalWithinTolerance(algorithm, 1, 1.5));
    }
}

public class ConvergenceTestRules
{
    [Fact]
    public void RelativeToleranceScalesWithTheValueAndBadErrorsEndTheRun()
    {
        // Relative: an error of 0.5 at a value of 1000 is within 1e-3 * 1000 = 1, not at 100.
        double value = 1000, error = 0.5;
        var test = new Extreme.Mathematics.Algorithms.SimpleConvergenceTest();
        test.ConvergenceCriterion = ConvergenceCriterion.WithinRelativeTolerance;
        test.RelativeTolerance = 1e-3;
        test.ErrorEvaluator = () => error;
        test.ValueEvaluator = () => value;
        Assert.Equal(AlgorithmStatus.Converged, test.TestConvergence());
        value = 100;
        Assert.Equal(AlgorithmStatus.Busy, test.TestConvergence());
        error = double.NaN;
        Assert.Equal(AlgorithmStatus.BadFunction, test.TestConvergence());
        error = double.PositiveInfinity;
        Assert.Equal(AlgorithmStatus.Divergent, test.TestConvergence());
    }
}
