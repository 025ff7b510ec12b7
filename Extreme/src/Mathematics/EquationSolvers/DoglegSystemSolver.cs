using System;
using Extreme.Mathematics.Algorithms;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.EquationSolvers
{
    /// <summary>
    /// Solves a system of nonlinear equations F(x) = 0 with Powell's dogleg trust-region method:
    /// each step combines the Newton step -J⁻¹F with the steepest-descent step -JᵀF of ‖F‖²,
    /// kept within a trust region that grows or shrinks with how well the linear model predicted
    /// the decrease of ‖F‖².
    /// </summary>
    public class DoglegSystemSolver : ManagedIterativeAlgorithm<Vector>
    {
        private DenseVector current;
        private Vector value;
        private Matrix jacobian;
        private double radius;
        private double functionTolerance = 1e-10;
        private double stepTolerance = 1e-12;

        public DoglegSystemSolver()
        {
            MaxIterations = 100;
        }

        /// <summary>
        /// The function F: called with the point and a vector for the result (or
        /// <see langword="null"/>), it returns F at the point.
        /// </summary>
        public Func<Vector, Vector, Vector> TargetFunction { get; set; }

        /// <summary>
        /// The Jacobian of F: called with the point and a matrix for the result (or
        /// <see langword="null"/>), it returns the Jacobian at the point. It is always called
        /// right after <see cref="TargetFunction"/> at the same point.
        /// </summary>
        public Func<Vector, Matrix, Matrix> JacobianFunction { get; set; }

        /// <summary>The point the iteration starts from.</summary>
        public Vector InitialGuess { get; set; }

        /// <summary>The best point found so far.</summary>
        public DenseVector CurrentPoint
        {
            get { return current; }
        }

        /// <summary>Runs the solver and returns the solution it found.</summary>
        public Vector Solve()
        {
            Run();
            return current;
        }

        protected override void OnInit()
        {
            if (TargetFunction == null)
                throw new InvalidOperationException("The target function is not set.");
            if (JacobianFunction == null)
                throw new InvalidOperationException("The Jacobian function is not set.");
            if (ReferenceEquals(InitialGuess, null))
                throw new InvalidOperationException("The initial guess is not set.");
            current = InitialGuess.ToDenseVector();
            value = TargetFunction(current, null).ToDenseVector();
            jacobian = JacobianFunction(current, null);
            IncrementEvaluations(2);
            radius = 100.0 * Math.Max(1.0, current.Norm());
            if (value.Norm() <= functionTolerance)
                ReportSuccess(current, value.Norm());
        }

        protected override void Iterate()
        {
            double norm = value.Norm();
            // Steepest descent direction g = JᵀF and the Cauchy step along -g.
            Vector gradient = jacobian.MultiplyTranspose(value);
            double gradientNorm = gradient.Norm();
            if (gradientNorm == 0.0)
            {
                ReportFailure(current, norm, AlgorithmStatus.RoundOffError);
                return;
            }
            double jg = jacobian.Multiply(gradient).NormSquared();
            Vector cauchy = (-(gradientNorm * gradientNorm / jg)) * gradient;

            Vector newton = null;
            try
            {
                newton = -jacobian.ToDenseMatrix().Solve(value);
                if (double.IsNaN(newton.Norm()) || double.IsInfinity(newton.Norm()))
                    newton = null;
            }
            catch (MatrixSingularException)
            {
            }

            Vector step;
            if (!ReferenceEquals(newton, null) && newton.Norm() <= radius)
                step = newton;
            else if (ReferenceEquals(newton, null) || cauchy.Norm() >= radius)
                step = (-radius / gradientNorm) * gradient;
            else
            {
                // The point on the segment from the Cauchy step to the Newton step at the
                // boundary: ‖c + τ(n - c)‖ = radius.
                Vector d = newton - cauchy;
                double a = d.NormSquared(), b = 2 * cauchy.DotProduct(d), c = cauchy.NormSquared() - radius * radius;
                double tau = (-b + Math.Sqrt(b * b - 4 * a * c)) / (2 * a);
                step = cauchy + tau * d;
            }
            double stepNorm = step.Norm();

            DenseVector trial = (current + step).ToDenseVector();
            Vector trialValue = TargetFunction(trial, null).ToDenseVector();
            IncrementEvaluations();
            double predicted = norm * norm - (value + jacobian.Multiply(step)).NormSquared();
            double actual = norm * norm - trialValue.NormSquared();
            double ratio = predicted > 0 ? actual / predicted : -1.0;

            if (ratio < 0.25)
                radius = 0.25 * stepNorm;
            else if (ratio > 0.75 && stepNorm >= 0.99 * radius)
                radius = 2.0 * radius;

            if (ratio > 1e-4)
            {
                current = trial;
                value = trialValue;
                jacobian = JacobianFunction(current, null);
                IncrementEvaluations();
                if (value.Norm() <= functionTolerance || stepNorm <= stepTolerance * (current.Norm() + stepTolerance))
                {
                    ReportSuccess(current, value.Norm());
                    return;
                }
            }
            else if (radius <= stepTolerance * (current.Norm() + stepTolerance))
            {
                // The trust region has shrunk below what the arithmetic can resolve: the function
                // is evaluated at the accepted point again so that its state belongs to it.
                value = TargetFunction(current, null).ToDenseVector();
                jacobian = JacobianFunction(current, null);
                IncrementEvaluations(2);
                ReportFailure(current, value.Norm(), AlgorithmStatus.RoundOffError);
            }
        }
    }
}
