using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Optimization
{
    /// <summary>
    /// A linear program: a linear objective in variables with bounds, minimized or maximized
    /// subject to linear constraints. <see cref="Solve"/> uses the revised simplex method.
    /// </summary>
    public class LinearProgram
    {
        // The revised simplex method factorizes its basis anew after alj + m / alk updates
        // (m rows).
        internal const int alj = 50, alk = 10;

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
        /// forcing rows, fixed and empty columns); the reduced program goes to the revised
        /// simplex method (<see cref="IAB"/>) and its solution is mapped back.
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
                RevisedSimplex simplex = new RevisedSimplex();
                simplex.set_Model(model);
                status = simplex.dtd();
                if (status == OptimizationModelStatus.Optimal)
                {
                    DenseVector values = model.SolutionValues;
                    model.SolutionValues = Vector.Create(model.ColumnCount, i => values[i]);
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
    }
}
