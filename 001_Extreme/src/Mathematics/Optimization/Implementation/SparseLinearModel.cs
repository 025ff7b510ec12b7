using System.Collections.Generic;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme
{
    /// <summary>
    /// A linear program in the form the presolver works on: minimize c'x subject to bounds on x
    /// and on the rows of a sparse constraint matrix. Each row i has a slack s = -a_i'x whose
    /// bounds follow the column bounds in the bound arrays, so the row range [L, U] is stored as
    /// the slack range [-U, -L].
    /// </summary>
    internal class SparseLinearModel
    {
        SparseCompressedColumnMatrix constraintMatrix;
        double[] objectiveFunction;
        double[] lowerBounds;
        double[] upperBounds;
        DenseVector slackLowerBounds;
        DenseVector slackUpperBounds;
        List<int> integerColumnIndices = new List<int>();

        internal SparseLinearModel(SparseCompressedColumnMatrix constraintMatrix, double[] objective, double[] lowerBounds, double[] upperBounds)
        {
            SetLinearComponents(constraintMatrix, objective, lowerBounds, upperBounds);
        }

        /// <summary>
        /// Replaces the matrix, the objective and the bounds (columns first, then one slack per
        /// row), and resets the solution.
        /// </summary>
        internal void SetLinearComponents(SparseCompressedColumnMatrix matrix, double[] objective, double[] lowerBounds, double[] upperBounds)
        {
            constraintMatrix = matrix;
            objectiveFunction = objective;
            this.lowerBounds = lowerBounds;
            this.upperBounds = upperBounds;
            int rows = matrix.RowCount, columns = matrix.ColumnCount;
            slackLowerBounds = Vector.Create(rows, lowerBounds, columns, 1);
            slackUpperBounds = Vector.Create(rows, upperBounds, columns, 1);
            SolutionValues = Vector.Create(columns);
            DualSolution = Vector.Create(rows);
        }

        public SparseCompressedColumnMatrix ConstraintMatrix
        {
            get { return constraintMatrix; }
        }

        public int RowCount
        {
            get { return constraintMatrix.RowCount; }
        }

        public int ColumnCount
        {
            get { return constraintMatrix.ColumnCount; }
        }

        /// <summary>
        /// The costs of the columns (the entries past the columns belong to the slacks).
        /// </summary>
        public double[] ObjectiveFunction
        {
            get { return objectiveFunction; }
        }

        /// <summary>
        /// The constant term of the objective: the cost of the variables fixed by presolving.
        /// </summary>
        public double ObjectiveConstant { get; set; }

        public double[] LowerBounds
        {
            get { return lowerBounds; }
        }

        public double[] UpperBounds
        {
            get { return upperBounds; }
        }

        public DenseVector SlackLowerBounds
        {
            get { return slackLowerBounds; }
        }

        public DenseVector SlackUpperBounds
        {
            get { return slackUpperBounds; }
        }

        public double GetRowLowerBound(int row)
        {
            return -slackUpperBounds[row];
        }

        public double GetRowUpperBound(int row)
        {
            return -slackLowerBounds[row];
        }

        /// <summary>
        /// The indices of the columns that must take integer values.
        /// </summary>
        public List<int> IntegerColumnIndices
        {
            get { return integerColumnIndices; }
        }

        public IEnumerable<int> IntegerColumns
        {
            get { return integerColumnIndices; }
        }

        public DenseVector SolutionValues { get; set; }

        public DenseVector DualSolution { get; set; }
    }
}
