/*
 * Computes the eigenvalues and right eigenvectors of a dense nonsymmetric matrix once and stores
 * them in several forms. The core routine returns the real and imaginary part of each eigenvalue
 * and a real eigenvector matrix in which a complex conjugate pair takes two adjacent columns. From
 * these the code builds a complex eigenvalue vector and a complex eigenvector matrix. It also
 * builds real eigenvalues and eigenvectors that keep only the eigenvalues with zero imaginary
 * part.
 */
using System;
using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    partial class NonsymmetricEigenvalueDecompositionConcreteForDense<T>
    {
        /// <exclude/>
        public override void Decompose()
        {
            if (Done)
                return;

            DenseMatrix<T> workMatrix = this.BaseMatrix as DenseMatrix<T>;
            // Unless Overwrite is set, a clone is handed to the core routine, so the base matrix
            // keeps its values.
            if (!Overwrite)
                workMatrix = (DenseMatrix<T>)BaseMatrix.Clone();

            #region Decompose (General matrix)
            int order = workMatrix.RowCount;
            var matrixV = Matrix<T>.Create(order, order);

            var re = Vector<T>.Create(order);
            var im = Vector<T>.Create(order);

            int info;
            // 'N' and 'V' request no left eigenvectors and computed right eigenvectors; matrixV's
            // storage is passed for both outputs.
            CoreImplementations<T>.Decompositions.EigenvalueDecompose(
                'N', 'V', order, workMatrix.Storage, re.Storage.AsArray1D(),
                im.Storage.AsArray1D(), matrixV.Storage, matrixV.Storage, out info);

            // Flags singular when some eigenvalue has both a zero real and a zero imaginary part.
            for (int i = 0; i < order; i++)
            {
                if (Operations<T>.IsZero(re.GetValue(i)) && Operations<T>.IsZero(im.GetValue(i)))
                {
                    SetSingular();
                    break;
                }
            }

            RawEigenvectors = matrixV;
            ComplexEigenvalues = new ComposedComplexVector<T>(re, im);

            var eigenVectorMatrix = Matrix<Complex<T>>.Create(order, order);
            for (int i = 0; i < order; i++)
            {
                // A real eigenvalue's column is copied as is, with zero imaginary parts.
                if (Operations<T>.IsZero(im.GetValue(i)))
                {
                    // Real eigenvalue
                    for (int j = 0; j < matrixV.RowCount; j++)
                    {
                        eigenVectorMatrix.SetValue(new Complex<T>(matrixV.GetValue(j, i)), j, i);
                    }
                }
                else
                {
                    // Complex eigenvalue
                    for (int j = 0; j < matrixV.RowCount; j++)
                    {
                        // For a pair at columns i and i+1, column i holds the real part a and
                        // column i+1 the imaginary part b; a=1, b=2 gives 1+2i in column i and its
                        // conjugate 1-2i in column i+1.
                        var a = matrixV.GetValue(j, i);
                        var b = matrixV.GetValue(j, i + 1);
                        eigenVectorMatrix.SetValue(new Complex<T>(a, b), j, i);
                        eigenVectorMatrix.SetValue(new Complex<T>(a, Operations<T>.Negate(b)), j, i + 1);
                    }
                    // Skips column i+1, which the pair has already filled.
                    i++;
                }
            }

            ComplexEigenvectors = eigenVectorMatrix;

            // Counts the eigenvalues whose imaginary part is zero, that is, the real ones.
            int hermitian = 0;
            for (int i = 0; i < im.Length; i++)
            {
                if (Operations<T>.IsZero(im.GetValue(i))) hermitian++;
            }
            // When every eigenvalue is real, the real parts and the raw eigenvector matrix are
            // used directly.
            if (hermitian == re.Length)
            {
                HasComplexEigenvalues = false;
                Eigenvalues = re;
                Eigenvectors = matrixV;
            }
            else
            {
                // Otherwise only real eigenvalues and their columns are kept: eigenvalues 2, 1+i
                // and 1-i give Eigenvalues [2] and a one-column Eigenvectors.
                HasComplexEigenvalues = true;
                var d = Vector<T>.Create(hermitian);
                var vd = Matrix<T>.Create(matrixV.RowCount, hermitian);
                hermitian = 0;
                for (int i = 0; i < im.Length; i++)
                {
                    if (Operations<T>.IsZero(im.GetValue(i)))
                    {
                        d[hermitian] = re.GetValue(i);
                        matrixV.GetColumn(i).CopyTo(vd.GetColumn(hermitian));
                        hermitian++;
                    }
                }
                Eigenvalues = d;
                Eigenvectors = vd;
            }
            #endregion

            Done = true;
        }
    }
}
