namespace Extreme
{
    using System;
    using System.Collections.Generic;
    using Extreme.Mathematics;
    using Extreme.Mathematics.LinearAlgebra;

    /// <summary>
    /// The active set of the active-set method for quadratic programs (<see cref="ZS"/>): the
    /// bounds of variables and of constraint rows held at their value. Constraint c numbers the
    /// variables first (0 to n-1), then the rows; the normal of a variable bound is a unit vector,
    /// that of a row its coefficients. The bounds of row i are [-ub[n+i], -lb[n+i]] (the row's
    /// slack holds the negated bounds).
    /// </summary>
    internal class ActiveSet
    {
        readonly QuadraticProgramData program;
        readonly int n, m;
        readonly Vector[] rows;
        readonly List<int> active = new List<int>();
        readonly List<bool> atUpper = new List<bool>();
        readonly bool[] isActive;
        DenseMatrix basis;
        DenseVector targets;

        public ActiveSet(QuadraticProgramData program)
        {
            this.program = program;
            n = program.ColumnCount;
            m = program.RowCount;
            rows = m > 0 ? program.Z() : new Vector[0];
            isActive = new bool[n + m];
        }

        double Lower(int c)
        {
            return c < n ? program.amo[c] : -program.amp[c];
        }

        double Upper(int c)
        {
            return c < n ? program.amp[c] : -program.amo[c];
        }

        // The normal of constraint c applied to v.
        double Apply(int c, Vector v)
        {
            return c < n ? v[c] : rows[c - n].DotProduct(v);
        }

        /// <summary>The largest number of constraints that can be active at once.</summary>
        public int MaxActiveCount
        {
            get { return n + m; }
        }

        /// <summary>The number of active constraints.</summary>
        public int ActiveCount
        {
            get { return active.Count; }
        }

        /// <summary>Whether active constraint i is an equality (its bounds coincide).</summary>
        public bool IsBound(int i)
        {
            int c = active[i];
            return Lower(c) == Upper(c);
        }

        /// <summary>
        /// Whether active constraint i is held at its upper bound; its multiplier is then not
        /// positive at the optimum (at a lower bound not negative).
        /// </summary>
        public bool GreaterThanBound(int i)
        {
            return atUpper[i];
        }

        /// <summary>The normals of the active constraints, one per column.</summary>
        public Matrix ColumnSpaceBasis
        {
            get
            {
                if (basis == null)
                    Build();
                return basis;
            }
        }

        /// <summary>
        /// The values at which the active constraints are held, in a vector of the caller's own.
        /// </summary>
        public DenseVector Vector
        {
            get
            {
                if (targets == null)
                    Build();
                return targets.ToDenseVector();
            }
        }

        void Build()
        {
            int k = active.Count;
            basis = Matrix.Create(n, k);
            targets = Extreme.Mathematics.Vector.Create(k);
            for (int i = 0; i < k; i++)
            {
                int c = active[i];
                if (c < n)
                    basis[c, i] = 1.0;
                else
                    foreach (IndexValuePair entry in rows[c - n].NonzeroComponents)
                        basis[entry.Index, i] = entry.Value;
                targets[i] = atUpper[i] ? Upper(c) : Lower(c);
            }
        }

        void Add(int c, bool upper)
        {
            active.Add(c);
            atUpper.Add(upper);
            isActive[c] = true;
            basis = null;
            targets = null;
        }

        /// <summary>
        /// The active set at the starting point x with gradient g: the equality rows and fixed
        /// variables, and the bounds that x lies on where the gradient presses against them;
        /// a constraint whose normal depends on those already taken is left out.
        /// </summary>
        public void Init(DenseVector x, DenseVector g)
        {
            Clean();
            var orthonormal = new List<double[]>();
            for (int pass = 0; pass < 2; pass++)
            {
                for (int c = 0; c < n + m && active.Count < n; c++)
                {
                    if (isActive[c])
                        continue;
                    double lower = Lower(c), upper = Upper(c);
                    bool equality = lower == upper;
                    if ((pass == 0) != equality)
                        continue;
                    double value = Apply(c, x), slope = Apply(c, g);
                    double tolerance = 1e-10 * (1 + Math.Abs(value));
                    bool upperSide;
                    if (equality)
                        upperSide = false;
                    else if (Math.Abs(value - lower) <= tolerance && slope > 0)
                        upperSide = false;
                    else if (Math.Abs(value - upper) <= tolerance && slope < 0)
                        upperSide = true;
                    else
                        continue;
                    // Gram-Schmidt: the normal must add a direction of its own.
                    double[] normal = new double[n];
                    if (c < n)
                        normal[c] = 1.0;
                    else
                        foreach (IndexValuePair entry in rows[c - n].NonzeroComponents)
                            normal[entry.Index] = entry.Value;
                    double norm0 = Norm(normal);
                    foreach (double[] q in orthonormal)
                    {
                        double dot = 0;
                        for (int j = 0; j < n; j++) dot += q[j] * normal[j];
                        for (int j = 0; j < n; j++) normal[j] -= dot * q[j];
                    }
                    double norm = Norm(normal);
                    if (norm <= 1e-10 * norm0)
                        continue;
                    for (int j = 0; j < n; j++) normal[j] /= norm;
                    orthonormal.Add(normal);
                    Add(c, upperSide);
                }
            }
        }

        static double Norm(double[] v)
        {
            double sum = 0;
            foreach (double a in v) sum += a * a;
            return Math.Sqrt(sum);
        }

        /// <summary>
        /// The step along r from x, at most 1, up to the first inactive constraint that blocks it:
        /// that constraint is <paramref name="add"/> (-1 when none blocks), reached at its lower
        /// bound when <paramref name="decreasing"/>.
        /// </summary>
        public double GetNextPosition(DenseVector x, DenseVector r, out int add, out bool decreasing)
        {
            double step = 1.0;
            add = -1;
            decreasing = false;
            for (int c = 0; c < n + m; c++)
            {
                if (isActive[c])
                    continue;
                double rate = Apply(c, r);
                if (Math.Abs(rate) <= 1e-12)
                    continue;
                double value = Apply(c, x);
                double bound = rate < 0 ? Lower(c) : Upper(c);
                if (double.IsInfinity(bound))
                    continue;
                double s = Math.Max(0.0, (bound - value) / rate);
                if (s < step)
                {
                    step = s;
                    add = c;
                    decreasing = rate < 0;
                }
            }
            return step;
        }

        /// <summary>Makes constraint c active at its lower bound (or upper when not decreasing).</summary>
        public void Insert(int c, bool decreasing)
        {
            Add(c, !decreasing);
        }

        /// <summary>Releases active constraint i.</summary>
        public void Remove(int i)
        {
            isActive[active[i]] = false;
            active.RemoveAt(i);
            atUpper.RemoveAt(i);
            basis = null;
            targets = null;
        }

        /// <summary>Empties the active set.</summary>
        public void Clean()
        {
            active.Clear();
            atUpper.Clear();
            Array.Clear(isActive, 0, isActive.Length);
            basis = null;
            targets = null;
        }
    }
}
