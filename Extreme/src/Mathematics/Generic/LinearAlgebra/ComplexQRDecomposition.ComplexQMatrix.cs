namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    internal sealed partial class ComplexQRDecomposition<A>
    {
        private partial class ComplexQMatrix
        {
            /// <summary>
            /// The unitary factor Q (m by m, m the row count of the base matrix) of
            /// <paramref name="decomposition"/>, kept as its reflectors.
            /// </summary>
            public ComplexQMatrix(ComplexQRDecomposition<A> decomposition)
                : base(decomposition.BaseMatrix.RowCount, decomposition.BaseMatrix.RowCount, ArrayAttributes.Default)
            {
                this.decomposition = decomposition;
            }
        }
    }
}
