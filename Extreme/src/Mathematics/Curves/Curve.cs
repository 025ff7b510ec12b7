using System;

namespace Extreme.Mathematics.Curves
{
    /// <summary>
    /// Abstract base class for a real function of one variable that is described by a set of parameters.
    /// </summary>
    [Serializable]
    public abstract class Curve : ICloneable
    {
        CurveParameterCollection parameters;

        /// <summary>Initializes a curve with the given number of parameters, all zero.</summary>
        protected Curve(int parameterCount)
        {
            this.parameters = new CurveParameterCollection(this, new double[parameterCount]);
        }

        /// <summary>
        /// Initializes a curve with a copy of the given parameters (none when the array is null). The
        /// parameters stay writable whatever the flag: a linear combination's Add writes them.
        /// </summary>
        internal Curve(double[] parameters, bool readOnly)
        {
            this.parameters = new CurveParameterCollection(this,
                parameters == null ? new double[0] : (double[])parameters.Clone());
        }

        /// <summary>Gets the parameters of the curve.</summary>
        public CurveParameterCollection Parameters
        {
            get { return parameters; }
        }

        /// <summary>Returns the value of the curve at x.</summary>
        public abstract double ValueAt(double x);

        /// <summary>Returns the slope of the curve at x (central difference unless a derived curve knows better).</summary>
        public virtual double SlopeAt(double x)
        {
            double h = 6.0554544523933395e-06 * Math.Max(Math.Abs(x), 1.0);
            return (ValueAt(x + h) - ValueAt(x - h)) / (2.0 * h);
        }

        /// <summary>Returns the definite integral of the curve between two bounds (adaptive Simpson rule).</summary>
        public virtual double Integral(double lowerBound, double upperBound)
        {
            double fa = ValueAt(lowerBound), fb = ValueAt(upperBound);
            double fm = ValueAt(0.5 * (lowerBound + upperBound));
            double whole = (upperBound - lowerBound) * (fa + 4 * fm + fb) / 6.0;
            return Simpson(lowerBound, upperBound, fa, fm, fb, whole, 1e-12, 50);
        }

        double Simpson(double a, double b, double fa, double fm, double fb, double whole, double tolerance, int depth)
        {
            double m = 0.5 * (a + b);
            double flm = ValueAt(0.5 * (a + m)), frm = ValueAt(0.5 * (m + b));
            double left = (m - a) * (fa + 4 * flm + fm) / 6.0;
            double right = (b - m) * (fm + 4 * frm + fb) / 6.0;
            if (depth <= 0 || Math.Abs(left + right - whole) <= 15 * tolerance)
                return left + right + (left + right - whole) / 15.0;
            return Simpson(a, m, fa, flm, fm, left, 0.5 * tolerance, depth - 1)
                + Simpson(m, b, fm, frm, fb, right, 0.5 * tolerance, depth - 1);
        }

        /// <summary>Returns a curve that is the derivative of this curve.</summary>
        public virtual Curve GetDerivative()
        {
            return new DerivativeCurve(this);
        }

        /// <summary>Returns the roots of the curve.</summary>
        public virtual double[] FindRoots()
        {
            throw new NotSupportedException();
        }

        /// <summary>Returns a curve fitter for curves of this type.</summary>
        public virtual CurveFitter GetCurveFitter()
        {
            throw new NotSupportedException();
        }

        /// <summary>Called before a parameter is given a new value.</summary>
        protected internal virtual void OnParameterChanging(int index, double value)
        {
        }

        /// <summary>Called after a parameter was given a new value.</summary>
        protected internal virtual void OnParameterChanged(int index, double value)
        {
        }

        /// <summary>Returns a copy of the curve with its own parameters.</summary>
        public virtual object Clone()
        {
            Curve copy = (Curve)MemberwiseClone();
            copy.parameters = new CurveParameterCollection(copy, (double[])parameters.parameters.Clone());
            return copy;
        }

        [Serializable]
        sealed class DerivativeCurve : Curve
        {
            readonly Curve curve;

            public DerivativeCurve(Curve curve) : base(0)
            {
                this.curve = curve;
            }

            public override double ValueAt(double x)
            {
                return curve.SlopeAt(x);
            }
        }
    }

    /// <summary>
    /// The parameters of a <see cref="Curve"/>; a change goes through the curve's change notifications.
    /// </summary>
    [Serializable]
    public sealed class CurveParameterCollection
    {
        readonly Curve curve;
        internal double[] parameters;

        internal CurveParameterCollection(Curve curve, double[] parameters)
        {
            this.curve = curve;
            this.parameters = parameters;
        }

        /// <summary>Gets the number of parameters.</summary>
        public int Count
        {
            get { return parameters.Length; }
        }

        /// <summary>Gets or sets the parameter at the given index.</summary>
        public double this[int index]
        {
            get { return parameters[index]; }
            set
            {
                curve.OnParameterChanging(index, value);
                parameters[index] = value;
                curve.OnParameterChanged(index, value);
            }
        }

        /// <summary>Returns a copy of the parameters.</summary>
        public double[] ToArray()
        {
            return (double[])parameters.Clone();
        }
    }
}
