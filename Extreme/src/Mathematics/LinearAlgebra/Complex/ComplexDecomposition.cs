using System;
using System.Collections.ObjectModel;

namespace Extreme.Mathematics.LinearAlgebra.Complex
{
    /// <summary>
    /// The base of the decompositions of complex matrices, as Decomposition is that of the real
    /// ones: the base matrix, whether it may be overwritten, the factors and the singular flag.
    /// </summary>
    public abstract class ComplexDecomposition : ComplexLinearOperator
    {
        private ComplexMatrix matrix;
        private bool overwrite;
        private bool done;
        private bool singular;

        protected ComplexDecomposition(ComplexMatrix matrix, bool overwrite)
        {
            this.overwrite = overwrite;
            this.matrix = matrix;
        }

        public ComplexMatrix BaseMatrix
        {
            get { return matrix; }
        }

        public sealed override int RowCount
        {
            get { return matrix.RowCount; }
        }

        public sealed override int ColumnCount
        {
            get { return matrix.ColumnCount; }
        }

        public bool Overwrite
        {
            get { return overwrite; }
            // Once decomposed, the workspace choice is fixed.
            set { if (done) throw new InvalidOperationException(); overwrite = value; }
        }

        public abstract ReadOnlyCollection<ComplexMatrix> Factors { get; }

        protected bool Done
        {
            get { return done; }
            set { done = value; }
        }

        public abstract void Decompose();

        protected void SetSingular()
        {
            singular = true;
        }

        public override ComplexVector Multiply(ComplexVector vector)
        {
            ReadOnlyCollection<ComplexMatrix> factors = Factors;
            for (int i = factors.Count - 1; i >= 0; i--)
                vector = factors[i].Multiply(vector);
            return vector;
        }

        public override ComplexVector MultiplyTranspose(ComplexVector vector)
        {
            foreach (ComplexMatrix factor in Factors)
                vector = factor.MultiplyTranspose(vector);
            return vector;
        }

        public override ComplexMatrix Multiply(ComplexMatrix matrix)
        {
            ReadOnlyCollection<ComplexMatrix> factors = Factors;
            for (int i = factors.Count - 1; i >= 0; i--)
                matrix = factors[i].Multiply(matrix);
            return matrix;
        }

        public override ComplexMatrix MultiplyTranspose(ComplexMatrix matrix)
        {
            foreach (ComplexMatrix factor in Factors)
                matrix = factor.MultiplyTranspose(matrix);
            return matrix;
        }

        public override bool IsSingular()
        {
            Decompose();
            return singular;
        }
    }
}
