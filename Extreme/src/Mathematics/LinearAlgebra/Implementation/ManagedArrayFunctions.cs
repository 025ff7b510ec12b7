/*
 * Applies element-wise arithmetic, rounding, power, trigonometric and hyperbolic functions, plus
 * sums and extrema, to double values held in ArraySlice operands, using plain sequential loops
 * over the first `length` elements. Each element-wise method writes result[i] from the input
 * elements at the same index i only. Hybrid instances also look for a native
 * IVectorFunctions<double> through ImplementationManager, both at construction and through its
 * AddedImplementation event, and store it in nativeFunctions. The parallelism members report a
 * fixed degree of one.
 */
using System;
using System.Reflection;
using Extreme.Mathematics.Implementation;

namespace Extreme.Mathematics.LinearAlgebra.Implementation
{
	/// <summary>
	/// Provides a managed implementation of array utility functions.
	/// </summary>
    public class ManagedArrayFunctions
        : IVectorFunctions<double>
    {
        /// <summary>
        /// Fixed at construction; it picks the Name text and decides whether the constructor looks
        /// up and subscribes for a native implementation.
        /// </summary>
        bool isHybrid;
        /// <summary>
        /// Stays null for non-hybrid instances unless the internal CoreProvider overload assigns
        /// it; hybrid instances fill it from the registry or the event.
        /// </summary>
        IVectorFunctions<double> nativeFunctions;
        /// <summary>
        /// Initializes a new instance of the <see cref="ManagedArrayFunctions"/> class.
        /// </summary>
        protected ManagedArrayFunctions()
            : this(false)
        { }

        /// <summary>
        /// The protected parameterless constructor chains here with false, so only internal callers
        /// can create hybrid instances.
        /// </summary>
        internal ManagedArrayFunctions(bool isHybrid)
        {
            this.isHybrid = isHybrid;

            if (isHybrid)
            {
                // Reads NativeImplementation only after IsImplemented confirms one is registered.
                if (ImplementationManager<IVectorFunctions<double>>.IsImplemented)
                    nativeFunctions = ImplementationManager<IVectorFunctions<double>>.NativeImplementation;
                // The event is reached through the type name, so it is static; the subscription
                // keeps this instance reachable for as long as the handler stays attached.
                ImplementationManager<IVectorFunctions<double>>.AddedImplementation += ManagedArrayFunctions_AddedImplementation;
            }
        }

        /// <summary>
        /// Gets the name of this implementation.
        /// </summary>
        public virtual string Name
        {
            get
            {
                // Text depends only on the isHybrid flag set at construction.
                return isHybrid ? "Hybrid managed/native implementation" : "Managed implementation";
            }
        }

        /// <summary>
        /// Gets the type implemented by this class.
        /// </summary>
        public Type ImplementedType
        {
            get { return typeof(IVectorFunctions<double>); }
        }

        /// <summary>
        /// Gets the architecture of the processor
        /// on which this implementation is optimized to run.
        /// </summary>
        public virtual ProcessorArchitecture Platform
        {
            // Reporting MSIL means the event handler below never adopts an instance of this class,
            // or any other MSIL implementation, as the native one.
            get { return ProcessorArchitecture.MSIL; }
        }

        /// <summary>
        /// Unlike the event handler, this overload checks neither isHybrid nor an existing value,
        /// so it always replaces nativeFunctions with the provider's ArrayFunctions.
        /// </summary>
        internal void ManagedArrayFunctions_AddedImplementation(CoreProvider sender)
        {
            nativeFunctions = sender.ArrayFunctions;
        }
        void ManagedArrayFunctions_AddedImplementation(object sender, ImplementationEventArgs<IVectorFunctions<double>> e)
        {
            // Only the first non-MSIL implementation announced while nativeFunctions is still null
            // is kept; later announcements are ignored.
            if (isHybrid && nativeFunctions == null)
            {
                if (e.Implementation.Platform != ProcessorArchitecture.MSIL)
                    nativeFunctions = e.Implementation;
            }
        }

        /// <summary>
        /// Writes only the first length elements; a zero or negative length leaves the slice
        /// unchanged.
        /// </summary>
        public void SetValue(int length, double value, Collections.ArraySlice<double> operand)
        {
            for (var i = 0; i < length; i++)
                operand[i] = value;
        }

        public double Sum(int length, Collections.ArraySlice<double> operand)
        {
            // Sums left to right, so an empty range gives 0 and any NaN element makes the sum NaN;
            // for [1, 2, 3] the running total goes 1, 3, 6.
            var result = 0.0;
            for (var i = 0; i < length; i++)
                result += operand[i];
            return result;
        }

        public double Max(int length, Collections.ArraySlice<double> operand)
        {
            // An empty range has no maximum, so NaN is returned instead of reading operand[0].
            if (length==0)
                return double.NaN;

            // Starts from the first element and folds in the rest with Math.Max, which returns NaN
            // if either argument is NaN; for [3, -1, 5] the result steps 3, 3, 5.
            var result = operand[0];
            for (var i = 1; i < length; i++)
                result = Math.Max(result, operand[i]);

            return result;
        }

        public double Min(int length, Collections.ArraySlice<double> operand)
        {
            // Mirrors Max: NaN for an empty range, and otherwise a running Math.Min, so for [3,
            // -1, 5] the result steps 3, -1, -1.
            if (length == 0)
                return double.NaN;

            var result = operand[0];
            for (var i = 1; i < length; i++)
                result = Math.Min(result, operand[i]);

            return result;
        }

        public virtual void Add(int length, Collections.ArraySlice<double> operand, double value, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = operand[i] + value;
        }

        /// <summary>
        /// The scalar is the minuend: value 10 with operand [3, 12] gives [7, -2].
        /// </summary>
        public virtual void SubtractFrom(int length, double value, Collections.ArraySlice<double> operand, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = value - operand[i];
        }

        public virtual void Multiply(int length, Collections.ArraySlice<double> first, Collections.ArraySlice<double> second, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = first[i] * second[i];
        }

        /// <summary>
        /// The scalar is the numerator; a zero element yields an infinity, or NaN when value is
        /// also zero, following IEEE division.
        /// </summary>
        public virtual void Divide(int length, double value, Collections.ArraySlice<double> operand, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = value / operand[i];
        }

        public virtual void Divide(int length, Collections.ArraySlice<double> first, Collections.ArraySlice<double> second, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = first[i] / second[i];
        }

        public virtual void Abs(int length, Collections.ArraySlice<double> operand, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = Math.Abs(operand[i]);
        }

        public virtual void Ceiling(int length, Collections.ArraySlice<double> operand, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = Math.Ceiling(operand[i]);
        }

        public virtual void Floor(int length, Collections.ArraySlice<double> operand, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = Math.Floor(operand[i]);
        }

        /// <summary>
        /// Acts as a lower clamp: value 0 turns [-2, 3] into [0, 3].
        /// </summary>
        public virtual void Max(int length, Collections.ArraySlice<double> operand, double value, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = Math.Max(operand[i], value);
        }

        /// <summary>
        /// Acts as an upper clamp: value 0 turns [-2, 3] into [-2, 0].
        /// </summary>
        public virtual void Min(int length, Collections.ArraySlice<double> operand, double value, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = Math.Min(operand[i], value);
        }

        public virtual void Exp(int length, Collections.ArraySlice<double> operand, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = Math.Exp(operand[i]);
        }

        /// <summary>
        /// Natural logarithm; zero elements give negative infinity and negative elements give NaN.
        /// </summary>
        public virtual void Log(int length, Collections.ArraySlice<double> operand, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = Math.Log(operand[i]);
        }

        public virtual void Sqrt(int length, Collections.ArraySlice<double> operand, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = Math.Sqrt(operand[i]);
        }

        public virtual void Pow(int length, Collections.ArraySlice<double> operand, double exponent, Collections.ArraySlice<double> result)
        {
            // Integral exponents go to the int overload: 2.0 becomes 2 and uses the squaring case,
            // 3.0 uses Elementary.Pow, while 2.5 stays on Math.Pow.
            if (exponent == (int)exponent)
                Pow(length, operand, (int)exponent, result);
            else
                for (int i = 0; i < length; i++)
                    result[i] = Math.Pow(operand[i], exponent);
        }

        public virtual void Pow(int length, Collections.ArraySlice<double> operand, int exponent, Collections.ArraySlice<double> result)
        {
            // Common small exponents get direct loops, and all other integers fall through to
            // Elementary.Pow.
            switch (exponent)
            {
                case 0:
                    // Exponent 0 writes 1 for every element without reading the operand, so even
                    // NaN or zero inputs give 1.
                    for (int i = 0; i < length; i++)
                        result[i] = 1;
                    break;
                case 1:
                    for (int i = 0; i < length; i++)
                        result[i] = operand[i];
                    break;
                case 2:
                    for (int i = 0; i < length; i++)
                        result[i] = operand[i] * operand[i];
                    break;
                // Exponent -1 takes the reciprocal, so a zero element gives an infinity.
                case -1:
                    for (int i = 0; i < length; i++)
                        result[i] = 1 / operand[i];
                    break;
                default:
                    for (int i = 0; i < length; i++)
                        result[i] = Elementary.Pow(operand[i], exponent);
                    break;
            }
        }

        public virtual void Hypot(int length, Collections.ArraySlice<double> first, Collections.ArraySlice<double> second, Collections.ArraySlice<double> result)
        {
            // Each result is Elementary.Hypot of the two elements at the same index; both input
            // slices need at least length elements.
            for (int i = 0; i < length; i++)
                result[i] = Elementary.Hypot(first[i], second[i]);
        }

        #region Trigonometric functions
        /// <summary>
        /// The trigonometric methods pass each element, taken as radians, straight to the matching
        /// Math function.
        /// </summary>
        public virtual void Sin(int length, Collections.ArraySlice<double> operand, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = Math.Sin(operand[i]);
        }
        public virtual void Cos(int length, Collections.ArraySlice<double> operand, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = Math.Cos(operand[i]);
        }
        public virtual void Tan(int length, Collections.ArraySlice<double> operand, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = Math.Tan(operand[i]);
        }
        public virtual void Asin(int length, Collections.ArraySlice<double> operand, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = Math.Asin(operand[i]);
        }
        public virtual void Acos(int length, Collections.ArraySlice<double> operand, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = Math.Acos(operand[i]);
        }
        public virtual void Atan(int length, Collections.ArraySlice<double> operand, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = Math.Atan(operand[i]);
        }
        /// <summary>
        /// The y slice comes first, matching the Math.Atan2 argument order; the signs of both
        /// elements decide the quadrant of each angle.
        /// </summary>
        public virtual void Atan2(int length, Collections.ArraySlice<double> y, Collections.ArraySlice<double> x, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = Math.Atan2(y[i], x[i]);
        }
        #endregion

        #region Hyperbolic functions
        public virtual void Sinh(int length, Collections.ArraySlice<double> operand, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = Math.Sinh(operand[i]);
        }
        public virtual void Cosh(int length, Collections.ArraySlice<double> operand, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = Math.Cosh(operand[i]);
        }
        public virtual void Tanh(int length, Collections.ArraySlice<double> operand, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = Math.Tanh(operand[i]);
        }
        /// <summary>
        /// The inverse hyperbolic methods call Elementary, while Sinh, Cosh and Tanh call Math.
        /// </summary>
        public virtual void Asinh(int length, Collections.ArraySlice<double> operand, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = Elementary.Asinh(operand[i]);
        }
        public virtual void Acosh(int length, Collections.ArraySlice<double> operand, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = Elementary.Acosh(operand[i]);
        }
        public virtual void Atanh(int length, Collections.ArraySlice<double> operand, Collections.ArraySlice<double> result)
        {
            for (int i = 0; i < length; i++)
                result[i] = Elementary.Atanh(operand[i]);
        }
        #endregion

        #region IParallelized Members

        /// <summary>
        /// Always reports 1, and the setter discards its value, so callers cannot change the
        /// sequential behaviour of these loops.
        /// </summary>
        public int MaxDegreeOfParallelism
        {
            get { return 1; }
            set { }
        }

        public bool HasSharedDegreeOfParallelism
        {
            // Always false: this implementation reports no shared degree of parallelism.
            get { return false; }
        }

        #endregion
    }
}
