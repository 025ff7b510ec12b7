namespace Extreme
{
    using System;
    using Extreme.Mathematics;
    using Extreme.Mathematics.LinearAlgebra;
    using Extreme.Mathematics.Optimization;

    /// <summary>
    /// The revised simplex method for a linear program held as <see cref="WR"/>: minimize c'x
    /// subject to [A I] x = 0 (one slack per row) and bounds on every variable. The basis is
    /// a sparse LU factorization with an eta file (<see cref="MS"/>), rows are chosen by
    /// <see cref="HS"/> and columns by the ratio tests of <see cref="VR"/>. The dual simplex
    /// runs from a dual feasible start (nonbasic variables at the bound their reduced cost asks
    /// for; a missing bound is replaced by a distant artificial one); costs shifted on the way are
    /// restored at the end and the primal simplex finishes from there.
    /// </summary>
    internal class RevisedSimplex
    {
        const double ArtificialBound = 1e7;
        const double PrimalTolerance = 1e-9;
        const double DualTolerance = 1e-9;
        const double PivotTolerance = 1e-9;

        LinearProgramModel model;
        int n, m;
        double[] cost, originalLower, originalUpper;
        DenseVector reducedCosts;
        SimplexVariableStatus[] states;
        SimplexBasis basis;
        Pricing pricing;
        RatioTest ratioTest;
        bool skipDualCheck, costsShifted;
        OptimizationSolutionReport report;

        /// <summary>Whether the model has been released (the program holds <see cref="QR.Z"/>).</summary>
        internal bool bql = true;
        /// <summary>Whether the dual ratio test flips bounds (<see cref="VR.AB"/>).</summary>
        internal bool bsm;

        /// <summary>The columns of [A I].</summary>
        internal Vector[] brd;
        /// <summary>The lower and upper bounds of the variables.</summary>
        internal double[] brg, brh;
        /// <summary>The entering column transformed by the inverse basis.</summary>
        internal Vector brm;
        /// <summary>The values of the basic variables, their upper and their lower bounds.</summary>
        internal DenseVector brl, brs, brt;

        /// <summary>A simplex method with the same settings, for another program.</summary>
        public RevisedSimplex CopySettings()
        {
            RevisedSimplex copy = new RevisedSimplex();
            copy.bsm = bsm;
            return copy;
        }

        /// <summary>The number of rows.</summary>
        public int get_RowCount()
        {
            return m;
        }

        /// <summary>The current basis.</summary>
        public SimplexBasis get_Basis()
        {
            return basis;
        }

        /// <summary>Whether the dual ratio test skips its check of the reduced costs' signs.</summary>
        public bool get_SkipDualCheck()
        {
            return skipDualCheck;
        }

        /// <summary>The program being solved.</summary>
        public LinearProgramModel get_Model()
        {
            return model;
        }

        public void set_Model(LinearProgramModel value)
        {
            model = value;
            bql = false;
            basis = null;
        }

        /// <summary>The dual feasibility tolerance.</summary>
        public double get_DualTolerance()
        {
            return DualTolerance;
        }

        /// <summary>The smallest pivot the dual ratio test takes.</summary>
        public double get_PivotTolerance()
        {
            return PivotTolerance;
        }

        /// <summary>The relative slack of the dual ratio test.</summary>
        public double get_RelativeSlack()
        {
            return 1e-9;
        }

        /// <summary>The report of the last solve.</summary>
        public OptimizationSolutionReport SolutionReport
        {
            get { return report; }
        }

        /// <summary>
        /// A negative dual step at column <paramref name="column"/>: its cost is shifted so that its
        /// reduced cost is zero, and the step becomes zero. The shifts are taken back at the end.
        /// </summary>
        public double O(double sign, int column, double ratio)
        {
            double d = reducedCosts[column];
            cost[column] -= d;
            reducedCosts[column] = 0.0;
            costsShifted = true;
            return 0.0;
        }

        double NonbasicValue(int j)
        {
            switch (states[j])
            {
                case SimplexVariableStatus.BB:
                    return brh[j];
                case SimplexVariableStatus.V:
                    return 0.0;
                default:
                    return brg[j];
            }
        }

        /// <summary>
        /// Solves the program; the values of the variables go to the program's solution (amx), the
        /// dual values to its AB, and the report to <see cref="SolutionReport"/>.
        /// </summary>
        public OptimizationModelStatus dtd()
        {
            n = model.ColumnCount;
            m = model.RowCount;
            int size = n + m;
            brd = model.dpv();
            brg = new double[size];
            brh = new double[size];
            Array.Copy(model.amo, brg, Math.Min(size, model.amo.Length));
            Array.Copy(model.amp, brh, Math.Min(size, model.amp.Length));
            originalLower = (double[])brg.Clone();
            originalUpper = (double[])brh.Clone();
            cost = new double[size];
            Array.Copy(model.amn, cost, Math.Min(size, model.amn.Length));
            reducedCosts = Vector.Create(size);
            brl = Vector.Create(m);
            brs = Vector.Create(m);
            brt = Vector.Create(m);
            skipDualCheck = false;
            costsShifted = false;

            states = new SimplexVariableStatus[size];
            for (int j = 0; j < n; j++)
            {
                if (brg[j] == brh[j])
                    states[j] = SimplexVariableStatus.Z;
                else if (!double.IsNegativeInfinity(brg[j]))
                    states[j] = SimplexVariableStatus.AB;
                else if (!double.IsPositiveInfinity(brh[j]))
                    states[j] = SimplexVariableStatus.BB;
                else
                {
                    brg[j] = -ArtificialBound;
                    brh[j] = ArtificialBound;
                    states[j] = SimplexVariableStatus.AB;
                }
            }
            basis = new SparseLUBasis(this);
            basis.SetSlackBasis(states);
            pricing = new Pricing();
            ratioTest = new DualRatioTest(this);

            OptimizationModelStatus status = DualSimplex();
            if (status == OptimizationModelStatus.Optimal && costsShifted)
            {
                Array.Copy(model.amn, cost, Math.Min(size, model.amn.Length));
                ComputeReducedCosts();
                status = PrimalSimplex();
            }
            if (status == OptimizationModelStatus.Optimal)
            {
                // A variable held at an artificial bound means the objective can go on improving.
                for (int j = 0; j < size; j++)
                    if (states[j] != SimplexVariableStatus.O && NonbasicValue(j) != originalLower[j] && NonbasicValue(j) != originalUpper[j]
                        && !(states[j] == SimplexVariableStatus.V && double.IsInfinity(originalLower[j]) && double.IsInfinity(originalUpper[j])))
                        status = OptimizationModelStatus.Unbounded;
            }

            report = new LinearProgramSolutionReport();
            report.ModelStatus = status;
            if (status == OptimizationModelStatus.Optimal)
            {
                // The basic values are computed afresh from the final basis.
                if (m > 0)
                {
                    basis.Refactor();
                    ComputeBasicValues();
                }
                DenseVector x = Vector.Create(size);
                for (int j = 0; j < size; j++)
                    if (states[j] != SimplexVariableStatus.O)
                        x[j] = NonbasicValue(j);
                for (int k = 0; k < m; k++)
                    x[basis.GetBasicVariable(k)] = brl[k];
                double value = model.amm;
                for (int j = 0; j < size; j++)
                    if (j < model.amn.Length && model.amn[j] != 0)
                        value += model.amn[j] * x[j];
                DenseVector y = Vector.Create(m);
                for (int k = 0; k < m; k++)
                    y[k] = model.amn.Length > basis.GetBasicVariable(k) ? model.amn[basis.GetBasicVariable(k)] : 0.0;
                if (m > 0)
                    basis.Btran(y, y);
                model.amx = x;
                model.AB = y;
                report.Result = x;
                ((LinearProgramSolutionReport)report).O = x;
                report.OptimalValue = value;
            }
            else
                report.OptimalValue = double.NaN;
            return status;
        }

        /// <summary>
        /// Factorizes the basis (after a singular one, the slack basis), computes the basic values
        /// and the reduced costs, and moves each nonbasic variable to the bound its reduced cost asks
        /// for.
        /// </summary>
        void Refactor()
        {
            if (m > 0)
                basis.Refactor();
            if (m > 0 && basis.get_IsSingular())
            {
                basis.RepairWithSlacks();
                for (int j = 0; j < states.Length; j++)
                {
                    if (states[j] != SimplexVariableStatus.AB)
                        continue;
                    if (brg[j] == brh[j])
                        states[j] = SimplexVariableStatus.Z;
                    else if (double.IsNegativeInfinity(brg[j]))
                    {
                        if (double.IsPositiveInfinity(brh[j]))
                        {
                            brg[j] = -ArtificialBound;
                            brh[j] = ArtificialBound;
                        }
                        else
                            states[j] = SimplexVariableStatus.BB;
                    }
                }
                basis.Refactor();
            }
            ComputeReducedCosts();
            for (int j = 0; j < states.Length; j++)
            {
                double d = reducedCosts[j];
                if (states[j] == SimplexVariableStatus.AB && d < -DualTolerance)
                {
                    if (double.IsPositiveInfinity(brh[j]))
                        brh[j] = brg[j] + ArtificialBound;
                    states[j] = SimplexVariableStatus.BB;
                }
                else if (states[j] == SimplexVariableStatus.BB && d > DualTolerance)
                {
                    if (double.IsNegativeInfinity(brg[j]))
                        brg[j] = brh[j] - ArtificialBound;
                    states[j] = SimplexVariableStatus.AB;
                }
            }
            ComputeBasicValues();
        }

        // x_B = -B^-1 N x_N, with the bounds of the basic variables.
        void ComputeBasicValues()
        {
            DenseVector rhs = Vector.Create(m);
            for (int j = 0; j < states.Length; j++)
            {
                if (states[j] == SimplexVariableStatus.O)
                    continue;
                double value = NonbasicValue(j);
                if (value == 0.0)
                    continue;
                foreach (IndexValuePair entry in brd[j].NonzeroComponents)
                    rhs[entry.Index] -= entry.Value * value;
            }
            if (m > 0)
                basis.Ftran(rhs, brl);
            for (int k = 0; k < m; k++)
            {
                int j = basis.GetBasicVariable(k);
                brs[k] = brh[j];
                brt[k] = brg[j];
            }
        }

        // d = c - A'y with B'y = c_B.
        void ComputeReducedCosts()
        {
            DenseVector y = Vector.Create(m);
            for (int k = 0; k < m; k++)
                y[k] = cost[basis.GetBasicVariable(k)];
            if (m > 0)
                basis.Btran(y, y);
            for (int j = 0; j < states.Length; j++)
                reducedCosts[j] = states[j] == SimplexVariableStatus.O ? 0.0 : cost[j] - brd[j].DotProduct(y);
        }

        // The row of the leaving position: e_r' B^-1 a_j for the nonbasic columns.
        SparseVector PivotRow(int r)
        {
            DenseVector rho = Vector.Create(m);
            rho[r] = 1.0;
            basis.Btran(rho, rho);
            SparseVector row = new SparseVector(states.Length);
            for (int j = 0; j < states.Length; j++)
            {
                if (states[j] == SimplexVariableStatus.O || states[j] == SimplexVariableStatus.Z)
                    continue;
                double value = brd[j].DotProduct(rho);
                if (Math.Abs(value) > 1e-12)
                    row.AppendEntry(value, j);
            }
            return row;
        }

        DenseVector TransformedColumn(int q)
        {
            DenseVector column = Vector.Create(m);
            basis.Ftran(brd[q], column);
            brm = column;
            return column;
        }

        // Column q becomes basic at position r with value enteringValue; the basic values move by
        // -step times the transformed column; the leaving variable takes state leavingState.
        void Pivot(int r, int q, DenseVector column, double step, double enteringValue, SimplexVariableStatus leavingState)
        {
            int p = basis.GetBasicVariable(r);
            for (int k = 0; k < m; k++)
                brl[k] -= step * column[k];
            states[p] = brg[p] == brh[p] ? SimplexVariableStatus.Z : leavingState;
            states[q] = SimplexVariableStatus.O;
            basis.SetBasic(r, q);
            brl[r] = enteringValue;
            brs[r] = brh[q];
            brt[r] = brg[q];
            if (basis.Update(r, column))
                basis.MarkStale();
        }

        int IterationLimit
        {
            get { return 50 * (states.Length + m) + 1000; }
        }

        OptimizationModelStatus DualSimplex()
        {
            for (int iteration = 0; iteration < IterationLimit; iteration++)
            {
                if (basis.IsStale)
                    Refactor();
                if (m == 0)
                    return OptimizationModelStatus.Optimal;
                double residual;
                SimplexVariableStatus leavingState;
                int r = pricing.SelectLeavingRow(brl, brs, brt, false, out residual, out leavingState);
                if (r < 0 || Math.Abs(residual) <= PrimalTolerance * (1 + Math.Abs(leavingState == SimplexVariableStatus.BB ? brs[r] : brt[r])))
                    return OptimizationModelStatus.Optimal;

                SparseVector row = PivotRow(r);
                double ratio;
                int q = ratioTest.DualTest(basis, leavingState, residual, reducedCosts, row, out ratio);
                if (q == -2)
                {
                    skipDualCheck = true;
                    basis.MarkStale();
                    continue;
                }
                if (q < 0)
                    return OptimizationModelStatus.Infeasible;

                DenseVector column = TransformedColumn(q);
                double pivot = column[r];
                if (Math.Abs(pivot) < PivotTolerance)
                {
                    basis.MarkStale();
                    continue;
                }
                int p = basis.GetBasicVariable(r);
                double target = leavingState == SimplexVariableStatus.BB ? brs[r] : brt[r];
                double step = (brl[r] - target) / pivot;
                foreach (IndexValuePair entry in row.NonzeroComponents)
                    reducedCosts[entry.Index] -= ratio * entry.Value;
                reducedCosts[q] = 0.0;
                reducedCosts[p] = -ratio;
                Pivot(r, q, column, step, NonbasicValue(q) + step, leavingState);
            }
            return OptimizationModelStatus.Unknown;
        }

        OptimizationModelStatus PrimalSimplex()
        {
            for (int iteration = 0; iteration < IterationLimit; iteration++)
            {
                if (basis.IsStale)
                {
                    basis.Refactor();
                    ComputeReducedCosts();
                    ComputeBasicValues();
                }
                double value;
                int q = pricing.SelectEnteringColumn(basis, reducedCosts, false, out value);
                if (q < 0)
                    return OptimizationModelStatus.Optimal;
                DenseVector column = TransformedColumn(q);
                SimplexVariableStatus newState;
                int r = ratioTest.PrimalTest(basis, q, out newState);
                double sign = states[q] == SimplexVariableStatus.BB ? -1 : 1;
                if (r < 0)
                {
                    double range = brh[q] - brg[q];
                    if (double.IsInfinity(range))
                        return OptimizationModelStatus.Unbounded;
                    for (int k = 0; k < m; k++)
                        brl[k] -= sign * range * column[k];
                    states[q] = states[q] == SimplexVariableStatus.BB ? SimplexVariableStatus.AB : SimplexVariableStatus.BB;
                    continue;
                }
                double delta = column[r] * sign;
                double t = delta < 0 ? (brl[r] - brs[r]) / delta : (brl[r] - brt[r]) / delta;
                if (t < 0)
                    t = 0;
                double enteringValue = NonbasicValue(q) + sign * t;
                SparseVector row = PivotRow(r);
                double ratio = reducedCosts[q] / column[r];
                int p = basis.GetBasicVariable(r);
                foreach (IndexValuePair entry in row.NonzeroComponents)
                    reducedCosts[entry.Index] -= ratio * entry.Value;
                reducedCosts[q] = 0.0;
                reducedCosts[p] = -ratio;
                Pivot(r, q, column, sign * t, enteringValue, delta > 0 ? SimplexVariableStatus.AB : SimplexVariableStatus.BB);
            }
            return OptimizationModelStatus.Unknown;
        }
    }
}
