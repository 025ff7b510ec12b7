using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Optimization
{
    /// <summary>
    /// A linear program: a linear objective in variables with bounds, minimized or maximized
    /// subject to linear constraints. <see cref="Solve"/> uses the two-phase simplex method.
    /// </summary>
    public class LinearProgram
    {
        const double Tolerance = 1e-9;

        internal ExtremumType alg;
        readonly List<LinearProgramVariable> variables = new List<LinearProgramVariable>();
        readonly List<LinearConstraint> constraints = new List<LinearConstraint>();
        LinearConstraintCollection constraintCollection;
        ReadOnlyCollection<LinearProgramVariable> variableCollection;

        /// <summary>
        /// The constant term of the objective function.
        /// </summary>
        internal double alp;
        OptimizationModelStatus status;
        double optimalValue = double.NaN;

        /// <summary>
        /// Gets or sets whether the objective is minimized or maximized.
        /// </summary>
        public ExtremumType ExtremumType
        {
            get { return alg; }
            set { alg = value; }
        }

        /// <summary>
        /// Gets the variables in the order they were added.
        /// </summary>
        public ReadOnlyCollection<LinearProgramVariable> Variables
        {
            get
            {
                if (variableCollection == null)
                    variableCollection = new ReadOnlyCollection<LinearProgramVariable>(variables);
                return variableCollection;
            }
        }

        /// <summary>
        /// Gets the constraints in the order they were added.
        /// </summary>
        public LinearConstraintCollection Constraints
        {
            get
            {
                if (constraintCollection == null)
                    constraintCollection = new LinearConstraintCollection(this, constraints);
                return constraintCollection;
            }
        }

        /// <summary>
        /// Gets the status of the last <see cref="Solve"/>.
        /// </summary>
        public OptimizationModelStatus Status
        {
            get { return status; }
        }

        /// <summary>
        /// Gets the value of the objective at the solution, or NaN when there is none.
        /// </summary>
        public double OptimalValue
        {
            get { return optimalValue; }
        }

        /// <summary>
        /// Adds a nonnegative variable with the given cost.
        /// </summary>
        public LinearProgramVariable AddVariable(string name, double cost)
        {
            return AddVariable(name, cost, 0.0, double.PositiveInfinity);
        }

        /// <summary>
        /// Adds a variable with the given cost and bounds.
        /// </summary>
        public LinearProgramVariable AddVariable(string name, double cost, double lowerBound, double upperBound)
        {
            LinearProgramVariable variable = new LinearProgramVariable(name);
            variable.Cost = cost;
            variable.LowerBound = lowerBound;
            variable.UpperBound = upperBound;
            variable.Position = variables.Count;
            variables.Add(variable);
            return variable;
        }

        /// <summary>
        /// Adds a constraint: the product of the coefficients with the variables, in the order
        /// they were added, compared with the right-hand side.
        /// </summary>
        public LinearConstraint AddLinearConstraint(string name, Vector coefficients, ConstraintType constraintType, double rightHandSide)
        {
            LinearConstraint constraint = new LinearConstraint(name, coefficients, constraintType, rightHandSide);
            constraint.Position = constraints.Count;
            constraints.Add(constraint);
            return constraint;
        }

        /// <summary>
        /// Solves the linear program and returns the values of the variables in the order they
        /// were added. When there is no optimal solution, <see cref="Status"/> says why and the
        /// values are NaN. The program is first reduced by presolving (empty, singleton and
        /// forcing rows, fixed and empty columns); the reduced program goes to the simplex
        /// method and its solution is mapped back.
        /// </summary>
        public Vector Solve()
        {
            int n = variables.Count, m = constraints.Count;
            // The simplex minimizes; a maximum is found as the minimum of the negated costs.
            double direction = alg == ExtremumType.Maximum ? -1 : 1;
            SparseCompressedColumnMatrix matrix = Matrix.CreateSparse(m, n);
            matrix.BeginFill();
            double[] objective = new double[n + m];
            double[] lower = new double[n + m];
            double[] upper = new double[n + m];
            for (int j = 0; j < n; j++)
            {
                for (int i = 0; i < m; i++)
                {
                    Vector a = constraints[i].Coefficients;
                    if (j < a.Length && a[j] != 0)
                        matrix.SetValueAtFilling(a[j], i, j);
                }
                objective[j] = direction * variables[j].Cost;
                lower[j] = variables[j].LowerBound;
                upper[j] = variables[j].UpperBound;
            }
            // The slack of row i is minus its activity, so its bounds are the row's bounds negated.
            for (int i = 0; i < m; i++)
            {
                lower[n + i] = -constraints[i].UpperBound;
                upper[n + i] = -constraints[i].LowerBound;
            }
            SparseLinearModel model = new SparseLinearModel(matrix, objective, lower, upper);
            Stack<PostsolveInformation> postsolve = new Stack<PostsolveInformation>();
            status = new PresolveAnalyzer(model, postsolve).Analyze();
            if (status == OptimizationModelStatus.Unknown)
            {
                double[] reduced = Solve(model, out status);
                if (reduced != null)
                {
                    model.SolutionValues = Vector.Create(reduced);
                    while (postsolve.Count > 0)
                        postsolve.Pop().Undo();
                }
            }

            double[] x = new double[n];
            optimalValue = status == OptimizationModelStatus.Optimal ? 0.0 : double.NaN;
            for (int j = 0; j < n; j++)
            {
                x[j] = status == OptimizationModelStatus.Optimal ? model.SolutionValues[j] : double.NaN;
                optimalValue += variables[j].Cost * x[j];
            }
            return Vector.Create(x);
        }

        // Solves the (presolved) model: minimize c'x with column bounds and row bounds.
        static double[] Solve(SparseLinearModel model, out OptimizationModelStatus status)
        {
            int n = model.ColumnCount, m = model.RowCount;
            // Each variable is written as offset + sign * y[column] - y[second], with y >= 0.
            double[] offset = new double[n];
            double[] sign = new double[n];
            int[] column = new int[n];
            int[] second = new int[n];
            int columns = 0;
            for (int j = 0; j < n; j++)
            {
                double lower = model.LowerBounds[j], upper = model.UpperBounds[j];
                second[j] = -1;
                column[j] = columns++;
                sign[j] = 1;
                if (!double.IsNegativeInfinity(lower))
                    offset[j] = lower;
                else if (!double.IsPositiveInfinity(upper))
                {
                    offset[j] = upper;
                    sign[j] = -1;
                }
                else
                    second[j] = columns++;
            }

            double[][] coefficients = new double[m][];
            for (int i = 0; i < m; i++)
                coefficients[i] = new double[n];
            foreach (RowColumnValueTriplet entry in model.ConstraintMatrix.NonzeroComponents)
                coefficients[entry.Row][entry.Column] = entry.Value;

            List<double[]> rows = new List<double[]>();
            List<int> senses = new List<int>(); // -1: <=, 0: =, 1: >=
            List<double> rhs = new List<double>();
            for (int i = 0; i < m; i++)
            {
                double[] row = new double[columns];
                double shift = 0;
                double[] a = coefficients[i];
                for (int j = 0; j < n; j++)
                {
                    if (a[j] == 0)
                        continue;
                    row[column[j]] += sign[j] * a[j];
                    if (second[j] >= 0)
                        row[second[j]] -= a[j];
                    shift += a[j] * offset[j];
                }
                double lower = model.GetRowLowerBound(i), upper = model.GetRowUpperBound(i);
                if (lower == upper)
                    AddRow(rows, senses, rhs, row, 0, upper - shift);
                else
                {
                    if (!double.IsPositiveInfinity(upper))
                        AddRow(rows, senses, rhs, row, -1, upper - shift);
                    if (!double.IsNegativeInfinity(lower))
                        AddRow(rows, senses, rhs, (double[])row.Clone(), 1, lower - shift);
                }
            }
            for (int j = 0; j < n; j++)
            {
                double lower = model.LowerBounds[j], upper = model.UpperBounds[j];
                if (!double.IsInfinity(lower) && !double.IsInfinity(upper))
                {
                    double[] row = new double[columns];
                    row[column[j]] = 1;
                    AddRow(rows, senses, rhs, row, -1, upper - lower);
                }
            }

            double[] cost = new double[columns];
            for (int j = 0; j < n; j++)
            {
                cost[column[j]] += sign[j] * model.ObjectiveFunction[j];
                if (second[j] >= 0)
                    cost[second[j]] -= model.ObjectiveFunction[j];
            }

            double[] y = Simplex(rows, senses, rhs, cost, out status);
            if (y == null)
                return null;
            double[] x = new double[n];
            for (int j = 0; j < n; j++)
            {
                x[j] = offset[j] + sign[j] * y[column[j]];
                if (second[j] >= 0)
                    x[j] -= y[second[j]];
            }
            return x;
        }

        static void AddRow(List<double[]> rows, List<int> senses, List<double> rhs, double[] row, int sense, double value)
        {
            rows.Add(row);
            senses.Add(sense);
            rhs.Add(value);
        }

        // Two-phase simplex on a dense tableau for: minimize cost * y, rows * y (sense) rhs, y >= 0.
        // Slack columns follow the structural ones, then one artificial column per row.
        static double[] Simplex(List<double[]> rows, List<int> senses, List<double> rhs, double[] cost, out OptimizationModelStatus status)
        {
            int m = rows.Count, n = cost.Length;
            int slacks = 0;
            foreach (int sense in senses)
                if (sense != 0)
                    slacks++;
            int artificial = n + slacks, width = artificial + m;
            double[][] t = new double[m][];
            int[] basis = new int[m];
            double scale = 1;
            for (int i = 0, s = n; i < m; i++)
            {
                t[i] = new double[width + 1];
                Array.Copy(rows[i], t[i], n);
                if (senses[i] != 0)
                    t[i][s++] = -senses[i];
                t[i][width] = rhs[i];
                if (rhs[i] < 0)
                    for (int k = 0; k < width + 1; k++)
                        t[i][k] = -t[i][k];
                t[i][artificial + i] = 1;
                basis[i] = artificial + i;
                scale += Math.Abs(rhs[i]);
            }

            // Phase I: minimize the sum of the artificial variables.
            double[] phaseOne = new double[width];
            for (int k = artificial; k < width; k++)
                phaseOne[k] = 1;
            Iterate(t, basis, phaseOne, width);
            double infeasibility = 0;
            for (int i = 0; i < m; i++)
                if (basis[i] >= artificial)
                    infeasibility += t[i][width];
            if (infeasibility > Tolerance * scale)
            {
                status = OptimizationModelStatus.Infeasible;
                return null;
            }
            // Artificial variables left in the basis at zero are pivoted out where their row allows.
            for (int i = 0; i < m; i++)
                if (basis[i] >= artificial)
                    for (int k = 0; k < artificial; k++)
                        if (Math.Abs(t[i][k]) > Tolerance)
                        {
                            Pivot(t, basis, i, k);
                            break;
                        }

            // Phase II: the real costs; artificial columns may no longer enter.
            double[] phaseTwo = new double[width];
            Array.Copy(cost, phaseTwo, n);
            if (!Iterate(t, basis, phaseTwo, artificial))
            {
                status = OptimizationModelStatus.Unbounded;
                return null;
            }
            double[] y = new double[n];
            for (int i = 0; i < m; i++)
                if (basis[i] < n)
                    y[basis[i]] = t[i][width];
            status = OptimizationModelStatus.Optimal;
            return y;
        }

        // Pivots until no column below enterLimit has a negative reduced cost (returns true), or an
        // entering column has no limiting row (unbounded, returns false). Bland's rule avoids cycling.
        static bool Iterate(double[][] t, int[] basis, double[] cost, int enterLimit)
        {
            int m = t.Length, width = cost.Length;
            while (true)
            {
                int enter = -1;
                for (int k = 0; k < enterLimit && enter < 0; k++)
                {
                    double reduced = cost[k];
                    for (int i = 0; i < m; i++)
                        reduced -= cost[basis[i]] * t[i][k];
                    if (reduced < -Tolerance)
                        enter = k;
                }
                if (enter < 0)
                    return true;
                int leave = -1;
                double best = 0;
                for (int i = 0; i < m; i++)
                {
                    if (t[i][enter] <= Tolerance)
                        continue;
                    double ratio = t[i][width] / t[i][enter];
                    if (leave < 0 || ratio < best - Tolerance || (ratio <= best + Tolerance && basis[i] < basis[leave]))
                    {
                        leave = i;
                        best = ratio;
                    }
                }
                if (leave < 0)
                    return false;
                Pivot(t, basis, leave, enter);
            }
        }

        static void Pivot(double[][] t, int[] basis, int row, int col)
        {
            double[] p = t[row];
            double pivot = p[col];
            for (int k = 0; k < p.Length; k++)
                p[k] /= pivot;
            for (int i = 0; i < t.Length; i++)
            {
                double factor = t[i][col];
                if (i == row || factor == 0)
                    continue;
                for (int k = 0; k < p.Length; k++)
                    t[i][k] -= factor * p[k];
            }
            basis[row] = col;
        }
    }
}
