using System;

namespace Extreme.Mathematics.LinearAlgebra.IterativeSolvers
{
    /// <summary>
    /// Solves a square system A x = b by the quasi-minimal residual method (QMR, without
    /// look-ahead or preconditioning), which needs only products with A and its transpose.
    /// </summary>
    public class QuasiMinimalResidualSolver
    {
        readonly Matrix matrix;
        double tolerance = 1e-10;
        int maxIterations;

        public QuasiMinimalResidualSolver(Matrix matrix)
        {
            if (object.ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            this.matrix = matrix;
            maxIterations = 10 * matrix.RowCount + 100;
        }

        /// <summary>The right-hand side b.</summary>
        public Vector RightHandSide { get; set; }

        /// <summary>The relative residual at which the iteration stops.</summary>
        public double Tolerance
        {
            get { return tolerance; }
            set { tolerance = value; }
        }

        DenseVector Product(Vector v, TransposeOperation operation)
        {
            return matrix.AddProductToVector(1.0, v, operation, 0.0, Vector.Create(matrix.RowCount));
        }

        /// <summary>Returns the solution x, starting from zero.</summary>
        public DenseVector Solve()
        {
            int n = matrix.RowCount;
            DenseVector x = Vector.Create(n);
            DenseVector r = RightHandSide.ToDenseVector();
            double normB = r.Norm();
            if (normB == 0)
                return x;
            DenseVector vt = r.ToDenseVector(), wt = r.ToDenseVector();
            double rho = vt.Norm(), xi = wt.Norm();
            double gamma = 1, eta = -1, theta = 0, epsilon = 1;
            DenseVector v = null, w = null, p = null, q = null, d = null, s = null;
            for (int i = 1; i <= maxIterations; i++)
            {
                if (rho == 0 || xi == 0)
                    break;
                v = (DenseVector)vt.ToDenseVector().MultiplyInPlace(1 / rho);
                w = (DenseVector)wt.ToDenseVector().MultiplyInPlace(1 / xi);
                double delta = w.DotProduct(v);
                if (delta == 0)
                    break;
                if (i == 1)
                {
                    p = v.ToDenseVector();
                    q = w.ToDenseVector();
                }
                else
                {
                    p.MultiplyInPlace(-xi * delta / epsilon).AddInPlace(v);
                    q.MultiplyInPlace(-rho * delta / epsilon).AddInPlace(w);
                }
                DenseVector pt = Product(p, TransposeOperation.None);
                epsilon = q.DotProduct(pt);
                if (epsilon == 0)
                    break;
                double beta = epsilon / delta;
                if (beta == 0)
                    break;
                vt = (DenseVector)pt.ToDenseVector().AddScaledInPlace(-beta, v);
                double rhoPrevious = rho;
                rho = vt.Norm();
                wt = (DenseVector)Product(q, TransposeOperation.Transpose).AddScaledInPlace(-beta, w);
                xi = wt.Norm();
                double thetaPrevious = theta, gammaPrevious = gamma;
                theta = rho / (gammaPrevious * Math.Abs(beta));
                gamma = 1 / Math.Sqrt(1 + theta * theta);
                eta = -eta * rhoPrevious * gamma * gamma / (beta * gammaPrevious * gammaPrevious);
                if (i == 1)
                {
                    d = (DenseVector)p.ToDenseVector().MultiplyInPlace(eta);
                    s = (DenseVector)pt.ToDenseVector().MultiplyInPlace(eta);
                }
                else
                {
                    double f = thetaPrevious * gamma;
                    d.MultiplyInPlace(f * f).AddScaledInPlace(eta, p);
                    s.MultiplyInPlace(f * f).AddScaledInPlace(eta, pt);
                }
                x.AddInPlace(d);
                r.AddScaledInPlace(-1, s);
                if (r.Norm() <= tolerance * normB)
                    break;
            }
            return x;
        }
    }
}
