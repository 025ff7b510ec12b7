using System;
using Extreme.Mathematics.Algorithms;

namespace Extreme.Mathematics.Optimization
{
    /// <summary>
    /// Base of the searches for an extremum of a function of one variable. The search works on a
    /// bracket (a lower and upper bound around a center with a lower value than both); a maximum is
    /// found as the minimum of the negated function.
    /// </summary>
    public abstract class OneDimensionalOptimizer : ManagedIterativeAlgorithm<double>
    {
        // The ratio by which a bracket search widens its steps.
        private const double GoldenRatio = 1.618033988749895;
        // The widenings a bracket search tries before it gives up.
        private const int MaxBracketSteps = 100;

        private readonly ExtremumBracket bracket = new ExtremumBracket();
        private readonly SimpleConvergenceTest solutionTest = new SimpleConvergenceTest();
        private Func<double, double> objectiveFunction;
        private Func<double, double> derivativeOfObjectiveFunction;
        private ExtremumType extremumType;
        private bool bracketValid;

        /// <summary>
        /// Initializes a new instance for the given kind of extremum.
        /// </summary>
        protected OneDimensionalOptimizer(ExtremumType extremumType)
        {
            this.extremumType = extremumType;
            // The error is the larger distance from the center to a bound, measured against a
            // tolerance scaled by the center.
            solutionTest.ErrorEvaluator = () => Math.Max(bracket.Center - bracket.LowerBound, bracket.UpperBound - bracket.Center);
            solutionTest.ValueEvaluator = () => bracket.Center;
            ConvergenceTests.Add(solutionTest);
        }

        /// <summary>Gets or sets the function whose extremum is sought.</summary>
        public Func<double, double> ObjectiveFunction
        {
            get { return objectiveFunction; }
            set
            {
                if (Status == AlgorithmStatus.Busy)
                    throw AlgorithmException.CantSetPropertyWhileBusy();
                objectiveFunction = value;
                bracketValid = false;
            }
        }

        /// <summary>Gets or sets the derivative of the objective function.</summary>
        public Func<double, double> DerivativeOfObjectiveFunction
        {
            get { return derivativeOfObjectiveFunction; }
            set
            {
                if (Status == AlgorithmStatus.Busy)
                    throw AlgorithmException.CantSetPropertyWhileBusy();
                derivativeOfObjectiveFunction = value;
            }
        }

        /// <summary>Gets or sets whether a minimum or a maximum is sought.</summary>
        public ExtremumType ExtremumType
        {
            get { return extremumType; }
            set
            {
                if (Status == AlgorithmStatus.Busy)
                    throw AlgorithmException.CantSetPropertyWhileBusy();
                extremumType = value;
                bracketValid = false;
            }
        }

        /// <summary>Gets the test on the width of the bracket around the extremum.</summary>
        public SimpleConvergenceTest SolutionTest
        {
            get { return solutionTest; }
        }

        /// <summary>Gets the bracket the search works on.</summary>
        internal ExtremumBracket O
        {
            get { return bracket; }
        }

        /// <summary>Gets whether a bracket around the extremum has been found.</summary>
        public bool IsBracketValid
        {
            get { return bracketValid; }
        }

        /// <summary>Gets the most recent estimate of the extremum.</summary>
        public double Extremum
        {
            get { return bracket.Center; }
        }

        /// <summary>Gets the value of the objective function at the extremum.</summary>
        public double ValueAtExtremum
        {
            get { return extremumType == ExtremumType.Minimum ? bracket.CenterValue : -bracket.CenterValue; }
        }

        /// <summary>Evaluates the objective function, negated for a maximum.</summary>
        protected double Evaluate(double x)
        {
            double value = objectiveFunction(x);
            IncrementEvaluations();
            return extremumType == ExtremumType.Minimum ? value : -value;
        }

        /// <summary>Evaluates the derivative of the objective function, negated for a maximum.</summary>
        protected double EvaluateDerivative(double x)
        {
            double value = derivativeOfObjectiveFunction(x);
            return extremumType == ExtremumType.Minimum ? value : -value;
        }

        /// <summary>Looks for a bracket, starting from the points 0 and 1.</summary>
        public void FindBracket()
        {
            FindBracket(0.0, 1.0);
        }

        /// <summary>
        /// Looks for a bracket, starting from two points: steps go downhill, each the golden ratio
        /// longer than the one before, until the value rises again.
        /// </summary>
        public void FindBracket(double lowerBound, double upperBound)
        {
            if (objectiveFunction == null)
                ThrowHelper.ThrowInvalidOperation("optNoObjectiveFunction");
            double a = lowerBound, b = upperBound;
            double fa = Evaluate(a), fb = Evaluate(b);
            if (fb > fa)
            {
                double t = a; a = b; b = t;
                t = fa; fa = fb; fb = t;
            }
            double c = b + GoldenRatio * (b - a);
            double fc = Evaluate(c);
            int steps = 0;
            while (fc < fb && steps++ < MaxBracketSteps)
            {
                a = b; fa = fb;
                b = c; fb = fc;
                c = b + GoldenRatio * (b - a);
                fc = Evaluate(c);
            }
            bracketValid = fc >= fb;
            if (a < c)
            {
                bracket.LowerBound = a; bracket.LowerValue = fa;
                bracket.UpperBound = c; bracket.UpperValue = fc;
            }
            else
            {
                bracket.LowerBound = c; bracket.LowerValue = fc;
                bracket.UpperBound = a; bracket.UpperValue = fa;
            }
            bracket.Center = b;
            bracket.CenterValue = fb;
        }

        /// <summary>Checks that there is a function to search.</summary>
        protected override void OnInit()
        {
            base.OnInit();
            if (objectiveFunction == null)
                ThrowHelper.ThrowInvalidOperation("optNoObjectiveFunction");
        }

        /// <summary>Reports the center of the bracket as the extremum.</summary>
        protected override void OnConvergence()
        {
            ReportSuccess(bracket.Center, solutionTest.Error);
        }

        /// <summary>
        /// Runs the search and returns the extremum.
        /// </summary>
        public double FindExtremum()
        {
            Run();
            return Extremum;
        }
    }
}
