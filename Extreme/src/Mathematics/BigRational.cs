using System.Numerics;

namespace Extreme.Mathematics
{
    /// <summary>
    /// An exact rational number, kept in lowest terms with a positive denominator.
    /// </summary>
    public sealed class BigRational
    {
        private readonly BigInteger numerator;
        private readonly BigInteger denominator;

        /// <summary>Creates a BigRational with the value of an integer.</summary>
        public BigRational(BigInteger value) : this(value, BigInteger.One)
        {
        }

        /// <summary>Creates the BigRational numerator/denominator.</summary>
        public BigRational(BigInteger numerator, BigInteger denominator)
        {
            if (denominator.IsZero) throw new System.DivideByZeroException();
            BigInteger gcd = BigInteger.GreatestCommonDivisor(numerator, denominator);
            if (denominator.Sign < 0) gcd = -gcd;
            this.numerator = numerator / gcd;
            this.denominator = denominator / gcd;
        }

        /// <summary>The value 0.</summary>
        public static readonly BigRational Zero = new BigRational(BigInteger.Zero);
        /// <summary>The value 1.</summary>
        public static readonly BigRational One = new BigRational(BigInteger.One);

        public static implicit operator BigRational(int value)
        {
            return new BigRational(value);
        }

        public static BigRational operator +(BigRational a, BigRational b)
        {
            return new BigRational(a.numerator * b.denominator + b.numerator * a.denominator, a.denominator * b.denominator);
        }

        public static BigRational operator *(BigRational a, BigRational b)
        {
            return new BigRational(a.numerator * b.numerator, a.denominator * b.denominator);
        }

        public static BigRational operator /(BigRational a, BigRational b)
        {
            return new BigRational(a.numerator * b.denominator, a.denominator * b.numerator);
        }
    }
}
