using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Xunit;

namespace Extreme.Tests
{
    public class ComplexArithmeticTests
    {
        [Fact]
        public void ComplexOfDoubleDividesAndTakesRoots()
        {
            // (1+2i)/(3+4i) = (1+2i)(3-4i)/25 = (11+2i)/25
            Complex<double> q = new Complex<double>(1, 2) / new Complex<double>(3, 4);
            Assert.Equal(0.44, q.Re, 12);
            Assert.Equal(0.08, q.Im, 12);
            Assert.Equal(5.0, Complex<double>.Abs(new Complex<double>(-3, 4)), 12);
            Complex<double> r = Complex<double>.Sqrt(new Complex<double>(3, 4));
            Assert.Equal(2.0, r.Re, 12);
            Assert.Equal(1.0, r.Im, 12);
        }

        [Fact]
        public void GenericComplexOperationsWorkThroughOperationsOfT()
        {
            var ops = default(ComplexOperations<double>);
            // sqrt(-3+4i) = 1+2i, since (1+2i)^2 = -3+4i
            Complex<double> r = ops.Sqrt(new Complex<double>(-3, 4));
            Assert.Equal(1.0, r.Re, 12);
            Assert.Equal(2.0, r.Im, 12);
            // (2+i)/(1-i) = (2+i)(1+i)/2 = (1+3i)/2
            Complex<double> q = ops.Divide(new Complex<double>(2, 1), new Complex<double>(1, -1));
            Assert.Equal(0.5, q.Re, 12);
            Assert.Equal(1.5, q.Im, 12);
        }

        [Fact]
        public void DoubleComplexArithmetic()
        {
            DoubleComplex p = new DoubleComplex(2, 3) * new DoubleComplex(4, -1);   // 8 - 2i + 12i + 3 = 11 + 10i
            Assert.Equal(new DoubleComplex(11, 10), p);
            DoubleComplex c = DoubleComplex.ConjugateMultiply(new DoubleComplex(1, 2), new DoubleComplex(3, 4)); // (1-2i)(3+4i) = 11 - 2i
            Assert.Equal(new DoubleComplex(11, -2), c);
            double im;
            Assert.Equal(11.0, DoubleComplexOperations.ConjugateMultiply(new DoubleComplex(1, 2), new DoubleComplex(3, 4), out im));
            Assert.Equal(-2.0, im);
            DoubleComplex q = DoubleComplexOperations.Divide(new DoubleComplex(1, 2), new DoubleComplex(3, 4));
            Assert.Equal(0.44, q.Re, 12);
            Assert.Equal(0.08, q.Im, 12);
            Assert.Equal(5.0, DoubleComplex.Abs(new DoubleComplex(3, -4)), 12);
        }

        [Fact]
        public void OperationsOfDoubleFollowIeeeComparisonsAndIntegerPowers()
        {
            Assert.False(Operations<double>.LessThan(double.NaN, 1.0));
            Assert.False(Operations<double>.GreaterThanOrEqual(double.NaN, 1.0));
            Assert.Equal(0.25, Operations<double>.Pow(2.0, -2));
            Assert.Equal(5.0, Operations<double>.Hypot(3.0, -4.0), 12);
            Assert.Equal(-1.0, Operations<double>.MinusOne);
        }

        [Fact]
        public void GenericComplexAsinKeepsATinyImaginaryPart()
        {
            // asin(0.5 + iy) = pi/6 + iy/sqrt(1 - 0.25) to first order in y.
            Complex<double> r = default(ComplexOperations<double>).Asin(new Complex<double>(0.5, 1e-20));
            Assert.Equal(System.Math.PI / 6, r.Re, 14);
            Assert.Equal(1 / System.Math.Sqrt(0.75), r.Im * 1e20, 12);
        }
    }
}
