using System;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Curves
{
    /// <summary>
    /// Represents a basis set of curves or surfaces given by general functions.
    /// </summary>
    public class GeneralFunctionBasis : FunctionBasis
    {
        Func<double, double>[] functions;
        Func<double, double>[] derivatives;

        /// <summary>
        /// Initializes a new instance of the GeneralFunctionBasis class from a set of functions.
        /// </summary>
        /// <param name="basis">A list of functions to use as the basis.</param>
        public GeneralFunctionBasis(params Func<double, double>[] basis)
            : base(basis == null ? 0 : basis.Length)
        {
            if (Object.ReferenceEquals(basis, null))
                throw new ArgumentNullException("basis");

            // Cloning the array keeps later changes to the caller's array from changing the basis.
            functions = (Func<double, double>[])basis.Clone();
        }

        /// <summary>
        /// Initializes a new instance of the GeneralFunctionBasis class from a set of base functions and a set of their derivatives.
        /// </summary>
        /// <param name="basis">A list of functions to use as the basis.</param>        
        /// <param name="derivatives">A list of functions to use as the derivatives of the basis functions.</param>
        public GeneralFunctionBasis(Func<double, double>[] basis, Func<double, double>[] derivatives)
            : this(basis)
        {
            if (object.ReferenceEquals(derivatives, null))
                throw new ArgumentNullException("derivatives");

            // Each basis function needs exactly one derivative at the same index.
            if (!(derivatives.Length == this.Length))
                throw new DimensionMismatchException(DimensionType.Unknown, "derivatives", DimensionType.Unknown);

            this.derivatives = (Func<double, double>[])derivatives.Clone();
        }

        public bool HasDerivatives
        {
            get
            {
                // True only when the second constructor supplied derivatives.
                return !(derivatives == null);
            }
        }

        public override void FillValues(double x, DenseVector values)
        {
            if (object.ReferenceEquals(values, null))
                throw new ArgumentNullException("values");
            else if (!(values.Length >= this.Length))
                throw new DimensionMismatchException(DimensionType.Length, "values", StringResources.GetString("dimensionMismatchNotEnoughElements"));

            for (int i = 0; i < this.Length; i++)
                values[i] = functions[i](x);
        }

        public override void FillDerivatives(double x, DenseVector derivatives)
        {
            if (object.ReferenceEquals(derivatives, null))
                throw new ArgumentNullException("derivatives");
            else if (!(derivatives.Length >= functions.Length))
                throw new DimensionMismatchException(DimensionType.Length, "derivatives", StringResources.GetString("dimensionMismatchNotEnoughElements"));

            if (!HasDerivatives)
            {
                FillDerivativesInternal(x, derivatives);
            }
            else
            {
                for (int index = 0; index < this.derivatives.Length; index++)
                    derivatives[index] = this.derivatives[index](x);
            }
        }

        void FillDerivativesInternal(double x, DenseVector derivatives)
        {
            for (int i = 0; i < functions.Length; i++)
                derivatives[i] = FunctionMath.Derivative(this[i], x);
        }

        public override Func<double, double> this[int index]
        {
            get
            {
                // The range check relies on functions, which is never null after construction.
                if (!(index >= 0 && index < functions.Length))
                    throw new ArgumentOutOfRangeException("index");

                return functions[index];
            }
        }
    }
}
