using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme
{
    internal sealed partial class QRDecompositionImplementation<A>
    {
        private partial class QMatrix
        {
            /// <summary>
            /// The orthogonal factor Q (m by m, m the row count of the base matrix) of
            /// <paramref name="decomposition"/>, kept as its reflectors.
            /// </summary>
            public QMatrix(QRDecompositionImplementation<A> decomposition)
                : base(decomposition.BaseMatrix.RowCount, decomposition.BaseMatrix.RowCount, ArrayAttributes.Default)
            {
                O = decomposition;
            }
        }
    }
}
