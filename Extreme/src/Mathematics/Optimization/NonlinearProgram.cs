using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Optimization
{
    /// <summary>
    /// Minimizes a smooth function of several variables subject to bounds on the variables and
    /// linear constraints, by the spectral projected gradient method: steps along the projected
    /// negative gradient with Barzilai-Borwein step lengths and a nonmonotone line search.
    /// </summary>
    public class NonlinearProgram
    {
        private readonly ReadOnlyCollection<DecisionVariable> variables;
        private readonly List<LinearConstraint> constraints = new List<LinearConstraint>();
        private double optimalValue = double.NaN;
        private int maxIterations = 10000;
        private double tolerance = 1e-9;

        /// <summary>Initializes a program in the given number of variables, without bounds.</summary>
        public NonlinearProgram(int variableCount)
        {
            if (variableCount <= 0)
                throw new ArgumentOutOfRangeException("variableCount");
            var list = new DecisionVariable[variableCount];
            for (int i = 0; i < variableCount; i++)
            {
                list[i] = new DecisionVariable("x" + i);
                list[i].LowerBound = double.NegativeInfinity;
                list[i].UpperBound = double.PositiveInfinity;
                list[i].Position = i;
            }
            variables = new ReadOnlyCollection<DecisionVariable>(list);
        }

        /// <summary>Gets the variables, whose bounds can be set.</summary>
        public ReadOnlyCollection<DecisionVariable> Variables
        {
            get { return variables; }
        }

        /// <summary>Gets or sets the function to minimize.</summary>
        public Func<Vector, double> ObjectiveFunction { get; set; }

        /// <summary>
        /// Gets or sets the gradient of the objective: called with the point and the vector to
        /// fill, it returns the gradient.
        /// </summary>
        public Func<Vector, Vector, Vector> ObjectiveGradient { get; set; }

        /// <summary>Gets or sets the point the search starts from.</summary>
        public Vector InitialGuess { get; set; }

        /// <summary>Gets the value of the objective at the solution.</summary>
        public double OptimalValue
        {
            get { return optimalValue; }
        }

        /// <summary>
        /// Adds the constraint <paramref name="lowerBound"/> ≤ Σ coefficients[i] x[i] ≤
        /// <paramref name="upperBound"/>.
        /// </summary>
        public LinearConstraint AddLinearConstraint(string name, Vector coefficients, double lowerBound, double upperBound)
        {
            if (ReferenceEquals(coefficients, null))
                throw new ArgumentNullException("coefficients");
            if (coefficients.Length != variables.Count)
                throw new DimensionMismatchException();
            var constraint = new LinearConstraint(name, coefficients, ConstraintType.Equal, lowerBound);
            constraint.LowerBound = lowerBound;
            constraint.UpperBound = upperBound;
            constraint.Position = constraints.Count;
            constraints.Add(constraint);
            return constraint;
        }

        /// <summary>
        /// The point of the feasible set nearest to <paramref name="z"/> (Dykstra's alternating
        /// projections onto the box and each constraint's slab).
        /// </summary>
        private DenseVector Project(Vector z)
        {
            int n = variables.Count;
            DenseVector y = z.ToDenseVector();
            if (constraints.Count == 0)
            {
                ClipToBounds(y);
                return y;
            }
            var boxCorrection = Vector.Create(n);
            var corrections = new DenseVector[constraints.Count];
            for (int k = 0; k < corrections.Length; k++)
                corrections[k] = Vector.Create(n);
            for (int iteration = 0; iteration < 1000; iteration++)
            {
                DenseVector before = y.ToDenseVector();
                DenseVector t = (y + boxCorrection).ToDenseVector();
                y = t.ToDenseVector();
                ClipToBounds(y);
                boxCorrection = (t - y).ToDenseVector();
                for (int k = 0; k < constraints.Count; k++)
                {
                    t = (y + corrections[k]).ToDenseVector();
                    y = t.ToDenseVector();
                    var a = constraints[k].Coefficients;
                    double value = a.DotProduct(y), norm = a.NormSquared();
                    if (value > constraints[k].UpperBound)
                        y.AddScaledInPlace(-(value - constraints[k].UpperBound) / norm, a);
                    else if (value < constraints[k].LowerBound)
                        y.AddScaledInPlace((constraints[k].LowerBound - value) / norm, a);
                    corrections[k] = (t - y).ToDenseVector();
                }
                if ((y - before).NormSquared() <= 1e-30 * (1 + y.NormSquared()))
                    break;
            }
            ClipToBounds(y);
            return y;
        }

        private void ClipToBounds(DenseVector y)
        {
            for (int i = 0; i < y.Length; i++)
                y[i] = Math.Min(Math.Max(y[i], variables[i].LowerBound), variables[i].UpperBound);
        }

        private double Objective(Vector x)
        {
            double value = ObjectiveFunction(x);
            return double.IsNaN(value) ? double.PositiveInfinity : value;
        }

        private static double MaxNorm(Vector v)
        {
            double max = 0.0;
            for (int i = 0; i < v.Length; i++)
                max = Math.Max(max, Math.Abs(v[i]));
            return max;
        }

        /// <summary>Solves the program and returns the solution.</summary>
        public Vector Solve()
        {
            if (ObjectiveFunction == null)
                throw new InvalidOperationException("The objective function is not set.");
            if (ObjectiveGradient == null)
                throw new InvalidOperationException("The objective gradient is not set.");
            int n = variables.Count;
            DenseVector x = Project(ReferenceEquals(InitialGuess, null) ? Vector.Create(n) : InitialGuess);
            double f = Objective(x);
            DenseVector g = ObjectiveGradient(x, Vector.Create(n)).ToDenseVector();
            const int memory = 10;
            var history = new Queue<double>();
            history.Enqueue(f);
            double alpha = 1.0 / Math.Max(1e-10, MaxNorm(Project(x - g) - x));
            for (int iteration = 0; iteration < maxIterations; iteration++)
            {
                if (MaxNorm(Project(x - g) - x) <= tolerance * (1 + Math.Abs(f)))
                    break;
                alpha = Math.Min(1e10, Math.Max(1e-10, alpha));
                Vector d = Project(x - alpha * g) - x;
                double slope = g.DotProduct(d);
                double reference = double.NegativeInfinity;
                foreach (double value in history)
                    reference = Math.Max(reference, value);
                double lambda = 1.0, fNew;
                DenseVector xNew;
                while (true)
                {
                    xNew = (x + lambda * d).ToDenseVector();
                    fNew = Objective(xNew);
                    if (fNew <= reference + 1e-4 * lambda * slope)
                        break;
                    double next = double.IsInfinity(fNew) ? 0.1 * lambda
                        : -0.5 * lambda * lambda * slope / (fNew - f - lambda * slope);
                    lambda = Math.Min(0.5 * lambda, Math.Max(0.1 * lambda, next));
                    if (lambda < 1e-16)
                        break;
                }
                if (lambda < 1e-16)
                    break;
                DenseVector gNew = ObjectiveGradient(xNew, Vector.Create(n)).ToDenseVector();
                Vector s = xNew - x, y = gNew - g;
                double sty = s.DotProduct(y);
                alpha = sty <= 0 ? 1e10 : s.NormSquared() / sty;
                x = xNew;
                f = fNew;
                g = gNew;
                history.Enqueue(f);
                if (history.Count > memory)
                    history.Dequeue();
                if (MaxNorm(s) <= 1e-15 * (1 + MaxNorm(x)))
                    break;
            }
            optimalValue = ObjectiveFunction(x);
            return x;
        }
    }
}
