using System;
using Extreme.Mathematics;
using Extreme.Mathematics.Optimization.LineSearches;
using Xunit;

public class LineSearchTests
{
    [Fact]
    public void MoreThuenteFindsAStepThatMeetsTheStrongWolfeConditions()
    {
        // f(a) = (a - 2)^2 - 4 from a = 0: f(0) = 0, f'(0) = -4. With curvature factor 0.1 the
        // first step a = 1 (f' = -2) is refused; an accepted step has |2(a - 2)| <= 0.4.
        var search = new MoreThuenteLineSearch(null);
        search.ObjectiveFunction = a => (a - 2) * (a - 2) - 4;
        search.DerivativeOfObjectiveFunction = a => 2 * (a - 2);
        search.CurvatureFactor = 0.1;
        double step = search.FindExtremum();
        Assert.Equal(AlgorithmStatus.Converged, search.Status);
        Assert.InRange(step, 1.8, 2.2);
        Assert.True(search.IterationsNeeded > 1);
    }

    [Fact]
    public void BacktrackingShortensTheStepUntilTheValueDropsEnough()
    {
        // f(a) = (a - 0.1)^2 from 0: slope -0.2; a = 1 raises the value, the parabola through
        // f(0), f'(0) and f(1) has its minimum at 0.1, which meets the Armijo condition.
        var search = new BacktrackingLineSearch(null);
        search.ObjectiveFunction = a => (a - 0.1) * (a - 0.1);
        double lastDerivativeAt = double.NaN;
        search.DerivativeOfObjectiveFunction = a => { lastDerivativeAt = a; return 2 * (a - 0.1); };
        Assert.Equal(0.1, search.FindExtremum(), 12);
        Assert.Equal(AlgorithmStatus.Converged, search.Status);
        // The derivative is taken last at the accepted step, so the optimizer's gradient is there.
        Assert.Equal(0.1, lastDerivativeAt, 12);
    }
}
