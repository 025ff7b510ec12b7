using System;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Statistics.TimeSeriesAnalysis
{
    /// <summary>
    /// Autoregressive moving average models.
    /// </summary>
    internal static class ArimaModel
    {
        /// <summary>
        /// Estimates the parameters of an ARMA(<paramref name="arOrder"/>, <paramref name="maOrder"/>)
        /// model x[t] = c + Σ φ[i] x[t-i] + a[t] - Σ θ[j] a[t-j] by the Hannan-Rissanen method: the
        /// innovations a are estimated from a long autoregression fitted to the autocorrelations
        /// <paramref name="acf"/> (lags 0 to its length - 1), then x is regressed on a constant, its
        /// own lags and the lagged innovations.
        /// </summary>
        /// <param name="ar">Receives the AR polynomial 1 - φ[1] B - ...: { 1, -φ[1], ..., -φ[p] }.</param>
        /// <param name="ma">Receives { 1, θ[1], ..., θ[q] }.</param>
        /// <param name="c">Receives the constant.</param>
        /// <param name="variance">Receives the variance of the innovations.</param>
        internal static void EstimateParameters(int arOrder, int maOrder, Vector x, Vector acf,
            out DenseVector ar, out DenseVector ma, out double c, out double variance)
        {
            if (arOrder < 0) throw new ArgumentOutOfRangeException("arOrder");
            if (maOrder < 0) throw new ArgumentOutOfRangeException("maOrder");
            if (ReferenceEquals(x, null)) throw new ArgumentNullException("x");
            if (ReferenceEquals(acf, null)) throw new ArgumentNullException("acf");
            int n = x.Length;
            double mean = 0.0;
            for (int t = 0; t < n; t++)
                mean += x[t];
            mean /= n;

            // Innovations from the long autoregression (Durbin-Levinson on the autocorrelations).
            int m = maOrder > 0 ? acf.Length - 1 : 0;
            double[] innovations = new double[n];
            if (m > 0)
            {
                double[] phi = new double[m + 1], previous = new double[m + 1];
                double v = acf[0];
                for (int k = 1; k <= m; k++)
                {
                    double sum = acf[k];
                    for (int j = 1; j < k; j++)
                        sum -= previous[j] * acf[k - j];
                    double reflection = sum / v;
                    phi[k] = reflection;
                    for (int j = 1; j < k; j++)
                        phi[j] = previous[j] - reflection * previous[k - j];
                    v *= 1 - reflection * reflection;
                    Array.Copy(phi, previous, m + 1);
                }
                for (int t = m; t < n; t++)
                {
                    double e = x[t] - mean;
                    for (int j = 1; j <= m; j++)
                        e -= phi[j] * (x[t - j] - mean);
                    innovations[t] = e;
                }
            }

            int first = m + Math.Max(arOrder, maOrder);
            int rows = n - first, columns = 1 + arOrder + maOrder;
            if (rows < columns)
                throw new InsufficientDataException(first + columns, n);
            DenseMatrix design = Matrix.Create(rows, columns);
            DenseVector response = Vector.Create(rows);
            for (int r = 0; r < rows; r++)
            {
                int t = first + r;
                design[r, 0] = 1.0;
                for (int i = 1; i <= arOrder; i++)
                    design[r, i] = x[t - i];
                for (int j = 1; j <= maOrder; j++)
                    design[r, arOrder + j] = innovations[t - j];
                response[r] = x[t];
            }
            Vector b = new LeastSquaresSolver(design, response).Solve();
            Vector residuals = response - design * b;
            variance = residuals.NormSquared() / Math.Max(1, rows - columns);

            c = b[0];
            ar = Vector.Create(arOrder + 1);
            ar[0] = 1.0;
            for (int i = 1; i <= arOrder; i++)
                ar[i] = -b[i];
            ma = Vector.Create(maOrder + 1);
            ma[0] = 1.0;
            for (int j = 1; j <= maOrder; j++)
                ma[j] = -b[arOrder + j];
        }
    }
}
