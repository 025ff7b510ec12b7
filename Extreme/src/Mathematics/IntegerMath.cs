namespace Extreme.Mathematics
{
    /// <summary>
    /// Functions of integers.
    /// </summary>
    public static class IntegerMath
    {
        /// <summary>Gets whether <paramref name="n"/> is odd.</summary>
        public static bool IsOdd(int n)
        {
            return (n & 1) != 0;
        }

        /// <summary>Gets the smallest prime number greater than <paramref name="n"/>.</summary>
        public static int NextPrime(int n)
        {
            int candidate = n < 2 ? 2 : n + 1;
            while (!IsPrime(candidate))
                candidate++;
            return candidate;
        }

        private static bool IsPrime(int n)
        {
            if (n < 2) return false;
            if (n < 4) return true;
            if ((n & 1) == 0) return false;
            for (int d = 3; (long)d * d <= n; d += 2)
                if (n % d == 0) return false;
            return true;
        }
    }
}
