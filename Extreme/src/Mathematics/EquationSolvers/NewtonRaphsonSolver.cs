using System;
using Extreme.Mathematics.Algorithms;

namespace Extreme.Mathematics.EquationSolvers
{
    /// <summary>
    /// Finds a root of a function of one variable with Newton's method: each step moves by the
    /// function value over its derivative.
    /// </summary>
    public class NewtonRaphsonSolver : ManagedIterativeAlgorithm<double>
    {
        private readonly Func<double, double> targetFunction;
        private readonly Func<double, double> derivativeOfTargetFunction;
        private readonly double initialGuess;
        private readonly SimpleConvergenceTest solutionTest = new SimpleConvergenceTest();
        private double current, lastStep;

        /// <summary>
        /// Initializes a new solver for the given function and derivative, starting at
        /// <paramref name="initialGuess"/>.
        /// </summary>
        public NewtonRaphsonSolver(Func<double, double> targetFunction, Func<double, double> derivativeOfTargetFunction, double initialGuess)
        {
            this.targetFunction = targetFunction;
            this.derivativeOfTargetFunction = derivativeOfTargetFunction;
            this.initialGuess = initialGuess;
            MaxIterations = 100;
            // The size of the last step, against a tolerance scaled by the current estimate.
            solutionTest.ErrorEvaluator = () => lastStep;
            solutionTest.ValueEvaluator = () => current;
            ConvergenceTests.Add(solutionTest);
        }

        /// <summary>Runs the solver and returns the root it found.</summary>
        public double Solve()
        {
            Run();
            return current;
        }

        protected override void OnInit()
        {
            current = initialGuess;
            lastStep = double.PositiveInfinity;
        }

        protected override void Iterate()
        {
            double value = targetFunction(current);
            double derivative = derivativeOfTargetFunction(current);
            IncrementEvaluations(2);
            if (value == 0.0)
            {
                lastStep = 0.0;
                ReportSuccess(current, 0.0);
                return;
            }
            if (derivative == 0.0 || double.IsNaN(value) || double.IsNaN(derivative))
            {
                ReportFailure(current, double.NaN, AlgorithmStatus.BadFunction);
                return;
            }
            lastStep = value / derivative;
            current -= lastStep;
        }

        protected override void OnConvergence()
        {
            ReportSuccess(current, solutionTest.Error);
        }
    }
}
