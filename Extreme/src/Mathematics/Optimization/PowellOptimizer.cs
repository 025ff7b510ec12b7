/*
 * Minimizes a function by line searches along a set of search directions, which start as the
 * coordinate axes. Each Iterate runs one line search per direction from the current extremum and
 * notes which direction gave the largest drop in value. It then evaluates the point reflected
 * through the new extremum. If that point is better and a curvature test passes, the net move of
 * the iteration replaces the noted direction.
 */
using System;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Optimization
{
  /// <summary>
  /// Implements the Powell's conjugate directions method for minimization of real functions.
  /// </summary>
  /// <threadsafety static="true" instance="false" />
  public sealed class PowellOptimizer : DirectionalOptimizer
  {
    DenseVector startPoint;
    DenseVector[] searchDirections;

    int directionToDiscard;
    double maximalDecrease;

    public PowellOptimizer()
      : base(false)
    {
    }

    protected override void OnInit()
    {
      base.OnInit();

      // Enable convergence on single tolerances in the line searches:
      GradientTest.Enabled = false;
      // Each line search stops at the optimizer's own solution tolerance, and meeting any one of
      // its tolerances is enough.
      LineSearch.SolutionTest.Tolerance = this.SolutionTest.Tolerance;
      LineSearch.SolutionTest.ConvergenceCriterion = ConvergenceCriterion.WithinAnyTolerance;

      int n = Dimensions;
      searchDirections = new DenseVector[n];
      // Start from the unit vectors, so the first pass searches each coordinate axis in turn.
      for (int i = 0; i < n; i++)
      {
        searchDirections[i] = Vector.Create(Dimensions);
        searchDirections[i][i] = 1;
      }
      startPoint = Vector.Create(Dimensions);
      maximalDecrease = Double.PositiveInfinity;
    }

    protected override void Iterate()
    {
      directionToDiscard = 0;
      maximalDecrease = 0;
      Extremum.CopyTo(startPoint);
      double firstValue = ValueAtExtremum;
      double lastValue = firstValue;

      for (int i = 0; i < Dimensions; i++)
      {
        CurrentDirection = searchDirections[i];

        double alpha = DoLineSearch();
        double currentValue = LineSearch.ValueAtExtremum;

        // The drop in function value along direction i, measured against the value after the
        // previous line search.
        double decrease = lastValue - currentValue;
        if (decrease > maximalDecrease)
        {
          maximalDecrease = decrease;
          directionToDiscard = i;
        }

        lastValue = currentValue;
        // When evaluations run out mid-pass, the method returns before updating LastCorrection or
        // the directions.
        if (EvaluationsRemaining <= 0)
          return;
      }
      Extremum.CopyTo(LastCorrection);
      LastCorrection.SubtractInPlace(startPoint);
      SetValueAtExtremum(firstValue);
      SetValueAtExtremum(LineSearch.ValueAtExtremum);

      // The start point reflected through the new extremum, at x0 + 2*(x - x0).
      Vector startPointReflection = (2 * Extremum - startPoint);
      double startPointReflectionValue = Evaluate(startPointReflection);

      // If the reflected point is no better than the start, the directions are kept.
      if (startPointReflectionValue >= firstValue)
        return;
      double currentStartValue = firstValue;
      double t4 = currentStartValue - lastValue - maximalDecrease;
      double t5 = (currentStartValue - startPointReflectionValue);
      // The directions are also kept when this weighted curvature term is at least t5 squared
      // times the largest single drop.
      if (2 * (currentStartValue - 2 * lastValue + startPointReflectionValue) * t4 * t4
        >= t5 * t5 * maximalDecrease)
        return;

      // The noted direction's vector is overwritten in place with Extremum - startPoint.
      Extremum.CopyTo(searchDirections[directionToDiscard]);
      searchDirections[directionToDiscard].SubtractInPlace(startPoint);
      return;
    }
  }
}
