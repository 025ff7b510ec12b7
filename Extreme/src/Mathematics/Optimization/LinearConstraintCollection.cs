using System.Collections.Generic;
using System.Collections.ObjectModel;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Optimization
{
    /// <summary>
    /// The linear constraints of a linear program, in the order they were added. The
    /// coefficients are kept per constraint, that is, by row.
    /// </summary>
    public sealed class LinearConstraintCollection : ReadOnlyCollection<LinearConstraint>
    {
        readonly LinearProgram program;

        internal LinearConstraintCollection(LinearProgram program, IList<LinearConstraint> constraints)
            : base(constraints)
        {
            this.program = program;
        }

        /// <summary>
        /// Whether the coefficients are held by row, so that <see cref="dpm"/> gives the matrix
        /// directly; always so here.
        /// </summary>
        internal bool get_ByRow()
        {
            return true;
        }

        /// <summary>
        /// The transposed constraint matrix: column i holds the coefficients of constraint i.
        /// </summary>
        internal SparseCompressedColumnMatrix dpm()
        {
            int n = program.Variables.Count;
            SparseCompressedColumnMatrix transpose = Matrix.CreateSparse(n, Count);
            transpose.BeginFill();
            for (int i = 0; i < Count; i++)
            {
                Vector a = this[i].Coefficients;
                for (int j = 0; j < n && j < a.Length; j++)
                    if (a[j] != 0)
                        transpose.SetValueAtFilling(a[j], j, i);
            }
            return transpose;
        }

        /// <summary>
        /// The constraint matrix, one row per constraint.
        /// </summary>
        internal Matrix GetConstraintMatrix()
        {
            return dpm().Transpose();
        }
    }
}
