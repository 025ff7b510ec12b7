/*
 * Computes the determinant as the product of the eigenvalues. With complex eigenvalues the complex
 * product is taken and its real part returned, so (1+i)(1-i) gives 2.
 */
namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    partial class NonsymmetricEigenvalueDecomposition<T>
    {
        public override T GetDeterminant()
        {
            Decompose();

            if (HasComplexEigenvalues)
            {
                Complex<T> det = Complex<T>.One;
                for (int i = 0; i < complexEigenvalues.Length; i++)
                    det *= complexEigenvalues.GetValue(i);

                return det.Re;
            }
            return Eigenvalues.Product();
        }
    }
}
