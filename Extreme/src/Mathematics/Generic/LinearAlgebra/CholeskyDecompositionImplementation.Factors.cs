/*
 * Exposes the Cholesky factors as a read-only pair: the lower factor L followed by its transpose,
 * whose product L times L transposed gives the base matrix.
 */
using System;
using System.Collections.ObjectModel;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    partial class CholeskyDecompositionImplementation<A>
    {
        public override ReadOnlyCollection<Matrix<A>> Factors
        {
            get
            {
                Decompose();
                // The pair is built on the first call and kept in factorList, which later calls
                // return.
                if (Object.ReferenceEquals(factorList, null))
                {
                    Matrix<A> L = LowerTriangularFactor;
                    Matrix<A>[] factors = new Matrix<A>[]
                    {
                        L,
                        L.Transpose()
                    };
                    factorList = new ReadOnlyCollection<Matrix<A>>(factors);
                }
                return factorList;
            }
        }
    }
}
