using System;

namespace Extreme.Mathematics.Curves
{
    public partial class LinearCombination
    {
        /// <summary>
        /// Initializes a linear combination over the given basis with all coefficients zero.
        /// </summary>
        public LinearCombination(FunctionBasis basis)
            : base(basis == null ? 0 : basis.Length)
        {
            if (Object.ReferenceEquals(basis, null))
                throw new ArgumentNullException("basis");
            this.basis = basis;
        }
    }
}
