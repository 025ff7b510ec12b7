namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    partial class NonsymmetricEigenvalueDecomposition<T>
    {
        /// <summary>
        /// HasComplexEigenvalues runs the decomposition first if it has not run yet. Complex
        /// eigenvalues are compared by their magnitude.
        /// </summary>
        public override int Rank(T tolerance)
        {
            int rank = 0;
            if (HasComplexEigenvalues)
            {
                for (int i = 0; i < complexEigenvalues.Length; i++)
                {
                    if (Operations<T>.GreaterThanOrEqual(complexEigenvalues.GetValue(i).Magnitude, tolerance))
                        rank++;
                }
            }
            else
            {
                for (int i = 0; i < Eigenvalues.Length; i++)
                {
                    if (Operations<T>.GreaterThanOrEqual(
                        Operations<T>.Abs(Eigenvalues.GetValue(i)), tolerance))
                        rank++;
                }
            }
            return rank;
        }
    }
}
