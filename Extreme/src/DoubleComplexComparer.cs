using System; 
using System.Collections.Generic;
using Extreme.Mathematics;

namespace Extreme
{
    /// <summary>
    /// Double complex number comparer.
    /// </summary>
    internal class DoubleComplexComparer : System.Collections.IComparer
    {
        #region Initialization 

        /// <summary>
        /// The only constructor.
        /// </summary>
        public DoubleComplexComparer()
        { }

        #endregion

        #region System.Collections.IComparer members 

        /// <summary>
        /// Implements <see cref="System.Collections.IComparer.Compare"/>.
        /// </summary>
        /// <param name="a">Left-hand side argument.</param> 
        /// <param name="b">Right-hand side argument.</param> 
        /// <returns>Integer value signifying comparison result.</returns> 
        int System.Collections.IComparer.Compare(object a, object b)
        {
            // Null arguments throw from GetType before this check. Equal types are required, but a
            // pair of the same non-DoubleComplex type still passes here and fails at the cast
            // below.
            if (!(a.GetType() == b.GetType()))
                throw new InvalidCastException();

            DoubleComplex x = (DoubleComplex)a;
            DoubleComplex y = (DoubleComplex)b;

            return Compare(x, y);
        }

        #endregion

        #region Private methods 

        /// <summary>
        /// Compares arguments <paramref name="a"/> and <paramref name="b"/> and
        /// returns an integer value defining the result of comparison.
        /// </summary>
        /// <param name="a">Left-hand side argument.</param> 
        /// <param name="b">Right-hand side argument.</param> 
        /// <returns>Integer value signifying comparison result.</returns> 
        private static int Compare(DoubleComplex a, DoubleComplex b)
        {
            // Ordering is lexicographic, so (1, 5) sorts before (2, 0). A NaN real part is neither
            // less nor greater, so it falls through to the imaginary comparison.
            if (a.Re < b.Re)
            {
                return -1;
            }
            else if (a.Re > b.Re)
            {
                return 1;
            }
            else
            {
                // Reached only when the real parts are not ordered either way. Two values that tie
                // on both parts, including NaN parts, return 0.
                if (a.Im < b.Im)
                {
                    return -1;
                }
                else if (a.Im > b.Im)
                {
                    return 1;
                }
                else
                {
                    return 0;
                }
            }
        }

        #endregion
    }
}
