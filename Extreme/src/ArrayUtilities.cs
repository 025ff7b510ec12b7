using System;
using Extreme.Mathematics.Generic;

namespace Extreme
{
    /// <summary>
    /// Array helpers of the data frame.
    /// </summary>
    internal static class ArrayUtilities
    {
        /// <summary>Returns the positions of the elements of the mask that are true, in order.</summary>
        public static int[] ToIndexArray(Vector<bool> mask)
        {
            ArgumentCheck.NotNull(mask, "mask");
            int count = 0;
            for (int i = 0; i < mask.Length; i++)
                if (mask.GetValue(i)) count++;
            var result = new int[count];
            for (int i = 0, k = 0; i < mask.Length; i++)
                if (mask.GetValue(i)) result[k++] = i;
            return result;
        }

        /// <summary>Returns the array of the converted elements.</summary>
        public static U[] ConvertAll<T, U>(T[] array, Func<T, U> converter)
        {
            ArgumentCheck.NotNull(array, "array");
            var result = new U[array.Length];
            for (int i = 0; i < array.Length; i++)
                result[i] = converter(array[i]);
            return result;
        }
    }
}
