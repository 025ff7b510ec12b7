using System;
using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra.Complex;

namespace Extreme.Mathematics.SignalProcessing
{
    /// <summary>
    /// The two-dimensional Fourier transform of a real signal, which is conjugate symmetric:
    /// X[m - r, n - c] = conj(X[r, c]) (indexes modulo the dimensions). Only the rows 0 to m/2 are
    /// stored; the other rows are read and written through their mirror.
    /// </summary>
    public sealed class ComplexConjugateSignalMatrix : ComplexMatrix
    {
        private Array2D<DoubleComplex> storage;
        private readonly int halfRows;

        public ComplexConjugateSignalMatrix(int rowCount, int columnCount)
            : base(rowCount, columnCount)
        {
            halfRows = rowCount / 2;
            storage = new Array2D<DoubleComplex>(halfRows + 1, columnCount);
        }

        /// <summary>
        /// Uses the storage of <paramref name="values"/>, whose rows 0 to rowCount/2 hold the stored half.
        /// </summary>
        internal ComplexConjugateSignalMatrix(int rowCount, int columnCount, ComplexDenseMatrix values)
            : base(rowCount, columnCount)
        {
            halfRows = rowCount / 2;
            storage = values.Storage;
        }

        /// <summary>The stored half: rows 0 to RowCount/2, column-major.</summary>
        internal Array2D<DoubleComplex> SignalStorage
        {
            get { return storage; }
        }

        public override DoubleComplex GetValue(int row, int column)
        {
            if (row <= halfRows)
                return storage[row, column];
            return storage[RowCount - row, column == 0 ? 0 : ColumnCount - column].Conjugate();
        }

        public override void SetValue(DoubleComplex value, int row, int column)
        {
            if (row <= halfRows)
                storage[row, column] = value;
            else
                storage[RowCount - row, column == 0 ? 0 : ColumnCount - column] = value.Conjugate();
        }

        /// <summary>
        /// Fills the rows after RowCount/2 of <paramref name="target"/>, whose first rows hold the
        /// stored half, from the conjugate symmetry.
        /// </summary>
        internal void ExpandToTwoSided(Array2D<DoubleComplex> target)
        {
            for (int row = halfRows + 1; row < RowCount; row++)
                for (int column = 0; column < ColumnCount; column++)
                    target[row, column] = target[RowCount - row, column == 0 ? 0 : ColumnCount - column].Conjugate();
        }
    }
}
