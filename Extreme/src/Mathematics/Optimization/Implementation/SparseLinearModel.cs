using System.Collections.Generic;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme
{
    /// <summary>
    /// The presolver's view of the data of a linear program (<see cref="WR"/>): minimize c'x
    /// subject to bounds on x and on the rows of a sparse constraint matrix. Each row i has a
    /// slack s = -a_i'x whose bounds follow the column bounds in the bound arrays, so the row
    /// range [L, U] is stored as the slack range [-U, -L].
    /// </summary>
    internal class SparseLinearModel : LinearProgramModel
    {
        internal SparseLinearModel(SparseCompressedColumnMatrix constraintMatrix, double[] objective, double[] lowerBounds, double[] upperBounds)
            : base(constraintMatrix.RowCount, constraintMatrix.ColumnCount, objective, lowerBounds, upperBounds)
        {
            amt = constraintMatrix;
        }

        /// <summary>
        /// Replaces the matrix, the objective and the bounds (columns first, then one slack per
        /// row), and resets the solution.
        /// </summary>
        internal void SetLinearComponents(SparseCompressedColumnMatrix matrix, double[] objective, double[] lowerBounds, double[] upperBounds)
        {
            SetData(matrix, objective, lowerBounds, upperBounds);
        }

        public SparseCompressedColumnMatrix ConstraintMatrix
        {
            get
            {
                if (object.ReferenceEquals(amt, null))
                    amt = (SparseCompressedColumnMatrix)amu.Transpose();
                return amt;
            }
        }

        /// <summary>
        /// The costs of the columns (the entries past the columns belong to the slacks).
        /// </summary>
        public double[] ObjectiveFunction
        {
            get { return amn; }
        }

        /// <summary>
        /// The constant term of the objective: the cost of the variables fixed by presolving.
        /// </summary>
        public double ObjectiveConstant
        {
            get { return amm; }
            set { amm = value; }
        }

        public double[] LowerBounds
        {
            get { return amo; }
        }

        public double[] UpperBounds
        {
            get { return amp; }
        }

        public DenseVector SlackLowerBounds
        {
            get { return amr; }
        }

        public DenseVector SlackUpperBounds
        {
            get { return ams; }
        }

        public double GetRowLowerBound(int row)
        {
            return Z(row);
        }

        public double GetRowUpperBound(int row)
        {
            return V(row);
        }

        /// <summary>
        /// The indices of the columns that must take integer values.
        /// </summary>
        public List<int> IntegerColumnIndices
        {
            get { return ane; }
        }

        public IEnumerable<int> IntegerColumns
        {
            get { return ane; }
        }

        public DenseVector SolutionValues
        {
            get { return amx; }
            set { amx = value; }
        }

        public DenseVector DualSolution
        {
            get { return AB; }
            set { AB = value; }
        }
    }
}
