using System;
using System.Collections.ObjectModel;
using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra.Complex;
using CI = Extreme.Mathematics.CoreImplementations;

namespace Extreme.Mathematics.LinearAlgebra
{
    /// <summary>
    /// The eigenvalues and right eigenvectors of a real square matrix, A V = V D. The eigenvalues
    /// of a general matrix may be complex; RealEigenvalues and RealEigenvectors give their real parts.
    /// </summary>
    public class EigenvalueDecomposition : Decomposition
    {
        private Vector realEigenvalues;
        private Vector imaginaryEigenvalues;
        private Matrix realEigenvectors;
        private ComplexVector eigenvalues;
        private ComplexMatrix eigenvectors;
        private ReadOnlyCollection<Matrix> factors;

        protected internal EigenvalueDecomposition(Matrix matrix, bool overwrite)
            : base(matrix, overwrite)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            if (matrix.RowCount != matrix.ColumnCount)
                throw new MatrixNotSquareException();
        }

        /// <summary>
        /// The general eigenproblem (LAPACK's dgeev behind CoreImplementations). A complex pair
        /// λ = a ± bi has its eigenvector u ± iv in two adjacent columns u, v of the real result.
        /// </summary>
        public override void Decompose()
        {
            if (Done)
                return;
            int n = BaseMatrix.RowCount;
            DenseMatrix work = Overwrite ? BaseMatrix.AsDenseMatrix() : BaseMatrix.ToDenseMatrix();
            Array2D<double> a = work.GetColumnMajorStorage();
            double[] wr = new double[n], wi = new double[n];
            DenseMatrix vr = Matrix.Create(n, n);
            Array2D<double> vrStorage = vr.GetColumnMajorStorage();
            int info;
            CI.Decompositions.EigenvalueDecompose('N', 'V', n, a, new Array1D<double>(wr), new Array1D<double>(wi), vrStorage, vrStorage, out info);
            vr.SetColumnMajorStorage(vrStorage);
            SetEigenvalues(Vector.Create(wr), Vector.Create(wi), vr);
            Done = true;
        }

        /// <summary>Keeps the eigenvalues (real and imaginary parts) and the real eigenvector matrix.</summary>
        protected void SetEigenvalues(Vector real, Vector imaginary, Matrix vectors)
        {
            realEigenvalues = real;
            imaginaryEigenvalues = imaginary;
            realEigenvectors = vectors;
            eigenvalues = null;
            eigenvectors = null;
            for (int i = 0; i < real.Length; i++)
                if (real[i] == 0.0 && (imaginary == null || imaginary[i] == 0.0))
                    SetSingular();
        }

        public Vector RealEigenvalues
        {
            get { Decompose(); return realEigenvalues; }
        }

        public Matrix RealEigenvectors
        {
            get { Decompose(); return realEigenvectors; }
        }

        public ComplexVector Eigenvalues
        {
            get
            {
                Decompose();
                if (ReferenceEquals(eigenvalues, null))
                    eigenvalues = new ComposedComplexVector(realEigenvalues, imaginaryEigenvalues);
                return eigenvalues;
            }
        }

        /// <summary>The complex eigenvectors: for a pair (u, v) of columns, u + iv and u − iv.</summary>
        public ComplexMatrix Eigenvectors
        {
            get
            {
                Decompose();
                if (ReferenceEquals(eigenvectors, null))
                {
                    int n = realEigenvectors.RowCount;
                    ComplexDenseMatrix result = ComplexMatrix.Create(n, n);
                    for (int j = 0; j < n; j++)
                    {
                        bool pair = imaginaryEigenvalues != null && imaginaryEigenvalues[j] != 0.0 && j + 1 < n;
                        for (int i = 0; i < n; i++)
                        {
                            if (pair)
                            {
                                result[i, j] = new DoubleComplex(realEigenvectors[i, j], realEigenvectors[i, j + 1]);
                                result[i, j + 1] = new DoubleComplex(realEigenvectors[i, j], -realEigenvectors[i, j + 1]);
                            }
                            else
                                result[i, j] = new DoubleComplex(realEigenvectors[i, j]);
                        }
                        if (pair) j++;
                    }
                    eigenvectors = result;
                }
                return eigenvectors;
            }
        }

        /// <summary>Whether all eigenvalues are real, so that A = V D inv(V) holds in real numbers.</summary>
        private bool AllReal()
        {
            if (imaginaryEigenvalues == null) return true;
            for (int i = 0; i < imaginaryEigenvalues.Length; i++)
                if (imaginaryEigenvalues[i] != 0.0) return false;
            return true;
        }

        public override DenseVector Solve(DenseVector rightHandSide, bool overwrite)
        {
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();
            return BaseMatrix.GetLUDecomposition().Solve(rightHandSide, overwrite);
        }

        public override DenseMatrix Solve(DenseMatrix rightHandSide, bool overwrite)
        {
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();
            return BaseMatrix.GetLUDecomposition().Solve(rightHandSide, overwrite);
        }

        public override DenseVector SolveTranspose(DenseVector rightHandSide, bool overwrite)
        {
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();
            return BaseMatrix.GetLUDecomposition().SolveTranspose(rightHandSide, overwrite);
        }

        public override DenseMatrix SolveTranspose(DenseMatrix rightHandSide, bool overwrite)
        {
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();
            return BaseMatrix.GetLUDecomposition().SolveTranspose(rightHandSide, overwrite);
        }

        /// <summary>The product of the eigenvalues (the real part of the complex product).</summary>
        public override double GetDeterminant()
        {
            Decompose();
            return ComplexVector.Product(Eigenvalues).Re;
        }

        public override Matrix GetInverse(bool overwrite)
        {
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();
            return BaseMatrix.GetLUDecomposition().GetInverse(false);
        }

        /// <summary>The ratio of the largest to the smallest eigenvalue magnitude.</summary>
        public override double EstimateConditionNumber()
        {
            Decompose();
            return Eigenvalues.AbsoluteMax() / Eigenvalues.AbsoluteMin();
        }

        public override int Rank(double tolerance)
        {
            Decompose();
            if (tolerance < 0)
                tolerance = 2.220446049250313e-16 * BaseMatrix.RowCount * Eigenvalues.AbsoluteMax();
            int rank = 0;
            for (int i = 0; i < Eigenvalues.Length; i++)
                if (DoubleComplex.Abs(Eigenvalues[i]) > tolerance)
                    rank++;
            return rank;
        }

        /// <summary>V, D and inv(V) when the eigenvalues are real.</summary>
        public override ReadOnlyCollection<Matrix> Factors
        {
            get
            {
                Decompose();
                if (!AllReal())
                    throw new InvalidOperationException();
                if (ReferenceEquals(factors, null))
                    factors = new ReadOnlyCollection<Matrix>(new Matrix[] {
                        realEigenvectors, Matrix.CreateDiagonal(realEigenvalues), realEigenvectors.GetInverse() });
                return factors;
            }
        }
    }

    /// <summary>
    /// The eigenvalues (in ascending order) and orthonormal eigenvectors of a symmetric matrix,
    /// A = V D Vᵀ (LAPACK's dsyev behind CoreImplementations).
    /// </summary>
    public class SymmetricEigenvalueDecomposition : EigenvalueDecomposition
    {
        public SymmetricEigenvalueDecomposition(SymmetricMatrix matrix, bool overwrite)
            : base(matrix, overwrite)
        {
        }

        public override void Decompose()
        {
            if (Done)
                return;
            var symmetric = (SymmetricMatrix)BaseMatrix;
            int n = symmetric.RowCount;
            if (!Overwrite)
            {
                // Matrix.Clone returns a dense copy; a symmetric copy is a shallow copy with its
                // own storage.
                symmetric = (SymmetricMatrix)symmetric.ShallowCopy();
                symmetric.CloneData();
            }
            DenseMatrix work = symmetric.ToDenseMatrix();
            Array2D<double> a = work.GetColumnMajorStorage();
            double[] w = new double[n];
            int info;
            CI.Decompositions.SymmetricEigenvalueDecompose('V', MatrixTriangle.Lower, n, a, new Array1D<double>(w), out info);
            work.SetColumnMajorStorage(a);
            SetEigenvalues(Vector.Create(w), null, work);
            Done = true;
        }
    }

    /// <summary>The Cholesky decomposition of a dense symmetric matrix.</summary>
    internal sealed class DenseCholeskyDecomposition : CholeskyDecomposition
    {
        public DenseCholeskyDecomposition(SymmetricMatrix matrix, bool overwrite)
            : base(matrix, overwrite)
        {
        }
    }
}
