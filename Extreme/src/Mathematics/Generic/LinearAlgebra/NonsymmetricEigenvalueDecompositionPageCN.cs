/*
 * Exposes the complex eigenvalues, running the decomposition first if needed; derived classes fill
 * them through the protected setter.
 */
namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    partial class NonsymmetricEigenvalueDecomposition<T>
    {
        public Vector<Complex<T>> ComplexEigenvalues
        {
            get
            {
                Decompose();
                return this.complexEigenvalues;
            }
            protected set { this.complexEigenvalues = value; }
        }
    }
}
