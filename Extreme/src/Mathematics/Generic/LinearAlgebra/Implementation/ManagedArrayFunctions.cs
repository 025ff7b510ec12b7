/*
 * Element-wise vector operations on strided ArraySlice<T> views, for any element type T that
 * Operations<T> supports. Each method walks `length` elements through the slice indexer and
 * applies one Operations<T> call per element, writing into a separate result slice. SetValue is
 * the exception: it goes straight to the backing array and uses Array.Clear for zero fills. When
 * constructed in native mode, the instance takes a registered native IVectorFunctions<T> from
 * ImplementationManager and subscribes to later registrations. It always reports a parallelism of
 * 1.
 */
using System;
using System.Linq;
using System.Reflection;
using Extreme.Collections;

namespace Extreme.Mathematics.Generic.LinearAlgebra.Implementation
{
   public class ManagedArrayFunctions<T>:
		Extreme.Mathematics.Implementation.IVectorFunctions<T>
   {
      #region Data members

		/// <summary>
		/// Set only by the constructor; it picks the Name text and gates the registration handler.
		/// </summary>
		private bool usingNative = false;

		#endregion
		#region Construction and static methods

		/// <summary>
		/// Chains with false, so no native lookup is done and no event subscription is made.
		/// </summary>
		protected ManagedArrayFunctions()
         : this(false)
      {}

		/// <summary>
		/// In native mode, an already registered native implementation is taken first, then the
		/// instance subscribes so that one registered later can still be picked up. The event is
		/// static, so the subscriber list keeps this instance reachable.
		/// </summary>
		internal ManagedArrayFunctions(bool useNativeFunctions)
      {
			usingNative = useNativeFunctions;
			if (useNativeFunctions)
			{
				if(ImplementationManager<Extreme.Mathematics.Implementation.IVectorFunctions<T>>.HasNativeImplementation)
					nativeFunctions = ImplementationManager<Extreme.Mathematics.Implementation.IVectorFunctions<T>>.
						NativeImplementation;
				ImplementationManager<Extreme.Mathematics.Implementation.IVectorFunctions<T>>.AddedImplementation +=
					ManagedArrayFunctions_AddedImplementation;
			}
      }

		#endregion
		#region IImplementation Members

		public virtual string Name
		{
			// Reflects the requested mode, not whether a native implementation was actually found.
			get { return usingNative ? "Hybrid managed/native implementation" : "Managed implementation"; }
		}

		public Type ImplementedType
		{
			get { return typeof(Extreme.Mathematics.Implementation.IVectorFunctions<T>); }
		}

		public virtual ProcessorArchitecture Platform
		{
			// MSIL marks this as managed code; the registration handler skips MSIL
			// implementations, so a managed implementation is never taken as the native one.
			get { return ProcessorArchitecture.MSIL; }
		}

		#endregion

		/// <summary>
		/// Null until a native implementation is found at construction or registered later.
		/// </summary>
		private Extreme.Mathematics.Implementation.IVectorFunctions<T> nativeFunctions;

		/// <summary>
		/// Unlike the event handler, this overwrites unconditionally and ignores the mode and
		/// platform checks.
		/// </summary>
		internal void ManagedArrayFunctions_AddedImplementation(Extreme.Mathematics.Implementation.IVectorFunctions<T> implementation)
		{
			nativeFunctions = implementation;
		}
		/// <summary>
		/// First non-MSIL registration wins. If usingNative is false, or a native implementation is
		/// already held, later registrations are ignored.
		/// </summary>
		private void ManagedArrayFunctions_AddedImplementation(object sender, ImplementationEventArgs<Extreme.Mathematics.Implementation.IVectorFunctions<T>> e)
		{
			if (!usingNative || nativeFunctions != null)
				return;

			if (e.Implementation.Platform != ProcessorArchitecture.MSIL)
				nativeFunctions = e.Implementation;
		}


		#region IArrayFunctions<T,int,ArraySlice<T>> Members

		/// <summary>
		/// Fills `length` slots of the slice with value. Array.Clear writes default(T), so it is
		/// used only when both value and default(T) are zero.
		/// </summary>
		public void SetValue(int length, T value, ArraySlice<T> operand)
		{
			if (operand.Stride == 1)
			{
				if (Operations<T>.IsZero(value) && Operations<T>.IsZero(default(T)))
					Array.Clear(operand.Values, operand.Offset, length);
				else
				{
					int end = operand.Offset + length;
					T[] ovalues = operand.Values;
					for (int i = operand.Offset; i < end; i++)
						ovalues[i] = value;
				}
			}
			else
			{
				// The strided path steps the array index by the stride. For example, offset 2,
				// stride 3 and length 3 write indexes 2, 5 and 8.
				int index = operand.Offset;
				int ostride = operand.Stride;
				T[] ovalues = operand.Values;
				for (int i = 0; i < length; i++)
				{
					ovalues[index] = value;
					index += ostride;
				}
			}
		}

		/// <summary>
		/// Adds left to right starting from Zero, so a length of 0 returns Zero.
		/// </summary>
		public T Sum(int length, ArraySlice<T> operand)
		{
			T r = Operations<T>.Zero;
			Func<T, T, T> opadd = Operations<T>.Add;
			for (int i = 0; i < length; i++)
				r = opadd(r, operand[i]);

			return r;
		}

		/// <summary>
		/// An empty slice yields NaN rather than throwing. Otherwise the first element seeds the
		/// running maximum.
		/// </summary>
		public T Max(int length, ArraySlice<T> operand)
		{
			if (length == 0)
				return Operations<T>.NaN;

			var r = operand[0];
			for (int i = 1; i < length; i++)
				r = Operations<T>.Max(r, operand[i]);

			return r;
		}

		public T Min(int length, ArraySlice<T> operand)
		{
			if (length == 0)
				return Operations<T>.NaN;

			var r = operand[0];
			for (int i = 1; i < length; i++)
				r = Operations<T>.Min(r, operand[i]);

			return r;
		}

		/// <summary>
		/// Element i is read before result[i] is written, so passing the same slice as operand and
		/// result works in place.
		/// </summary>
		public virtual void Add(int length, ArraySlice<T> operand, T value,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Add(operand[i], value);
		}

		/// <summary>
		/// Operand order is value minus element. For example, value 10 and element 3 give 7.
		/// </summary>
		public virtual void SubtractFrom(int length, T value, ArraySlice<T> operand,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Subtract(value, operand[i]);
		}

		public virtual void Multiply(int length, ArraySlice<T> first, ArraySlice<T> second,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Multiply(first[i], second[i]);
		}

		/// <summary>
		/// Divides the scalar by each element (value / operand[i]), not the element by the scalar.
		/// </summary>
		public virtual void Divide(int length, T value, ArraySlice<T> operand,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Divide(value, operand[i]);
		}

		public virtual void Divide(int length, ArraySlice<T> first, ArraySlice<T> second,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Divide(first[i], second[i]);
		}

		public virtual void Abs(int length, ArraySlice<T> operand,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Abs(operand[i]);
		}

		public virtual void Ceiling(int length, ArraySlice<T> operand,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Ceiling(operand[i]);
		}

		public virtual void Floor(int length, ArraySlice<T> operand,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Floor(operand[i]);
		}

		/// <summary>
		/// Each result is max(element, value), which clamps the elements from below at value.
		/// </summary>
		public virtual void Max(int length, ArraySlice<T> operand, T value,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Max(operand[i], value);
		}

		public virtual void Min(int length, ArraySlice<T> operand, T value,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Min(operand[i], value);
		}

		public virtual void Exp(int length, ArraySlice<T> operand,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Exp(operand[i]);
		}

		public virtual void Log(int length, ArraySlice<T> operand,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Log(operand[i]);
		}

		public virtual void Sqrt(int length, ArraySlice<T> operand,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Sqrt(operand[i]);
      }

		public virtual void Pow(int length, ArraySlice<T> operand, T exponent,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Pow(operand[i], exponent);
      }

		/// <summary>
		/// Small exponents avoid the general Pow. 0 gives One for every element, 2 uses one
		/// multiply (3 becomes 9), and -1 uses Reciprocal. Every other exponent goes through
		/// Operations&lt;T&gt;.Pow.
		/// </summary>
		public virtual void Pow(int length, ArraySlice<T> operand, int exponent,
			ArraySlice<T> result)
		{
			switch (exponent)
			{
				case 0:
					for (int i = 0; i < length; i++)
						result[i] = Operations<T>.One;
					break;
				case 1:
					for (int i = 0; i < length; i++)
						result[i] = operand[i];
					break;
				case 2:
					for (int i = 0; i < length; i++)
						result[i] = Operations<T>.Multiply(operand[i], operand[i]);
					break;
				case -1:
					for (int i = 0; i < length; i++)
						result[i] = Operations<T>.Reciprocal(operand[i]);
					break;
				default:
					for (int i = 0; i < length; i++)
						result[i] = Operations<T>.Pow(operand[i], exponent);
					break;
			}
      }

		public virtual void Hypot(int length, ArraySlice<T> first, ArraySlice<T> second,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Hypot(first[i], second[i]);
      }

		public virtual void Sin(int length, ArraySlice<T> operand,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Sin(operand[i]);
		}

		public virtual void Cos(int length, ArraySlice<T> operand,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Cos(operand[i]);
		}

		public virtual void Tan(int length, ArraySlice<T> operand,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Tan(operand[i]);
		}

		public virtual void Asin(int length, ArraySlice<T> operand,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Asin(operand[i]);
		}

		public virtual void Acos(int length, ArraySlice<T> operand,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Acos(operand[i]);
		}

		public virtual void Atan(int length, ArraySlice<T> operand,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Atan(operand[i]);
		}

		/// <summary>
		/// Takes y first, then x, matching the Atan2(y, x) argument order.
		/// </summary>
		public virtual void Atan2(int length, ArraySlice<T> y, ArraySlice<T> x,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Atan2(y[i], x[i]);
		}

		public virtual void Sinh(int length, ArraySlice<T> operand,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Sinh(operand[i]);
		}

		public virtual void Cosh(int length, ArraySlice<T> operand,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Cosh(operand[i]);
		}

		public virtual void Tanh(int length, ArraySlice<T> operand,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Tanh(operand[i]);
		}

		public virtual void Asinh(int length, ArraySlice<T> operand,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Asinh(operand[i]);
		}

		public virtual void Acosh(int length, ArraySlice<T> operand,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Acosh(operand[i]);
		}

		public virtual void Atanh(int length, ArraySlice<T> operand,
			ArraySlice<T> result)
		{
			for (int i = 0; i < length; i++)
				result[i] = Operations<T>.Atanh(operand[i]);
		}

		#endregion

		#region IParallelized Members

		/// <summary>
		/// Fixed at 1. The setter discards its value, so callers cannot raise it.
		/// </summary>
		public int MaxDegreeOfParallelism
		{
			get { return 1; }
			set { }
		}

		public bool HasSharedDegreeOfParallelism
		{
			get { return false; }
		}

		#endregion
	}
}
