namespace Extreme {
  internal static class RT {
    /// <summary>
    /// Gets the next number greater than or equal to the
    /// specified number whose only prime factors
    /// are 2, 3 and 5.
    /// </summary>
    /// <param name="n"></param>
    /// <returns></returns>
    public static int NextComposite(int n) {
      while (true) {
        // Divides out every factor of 2, 3 and 5. Only a remainder of 1 means no other prime is
        // left. Example: 7 gives 8, 11 gives 12, and 1 is returned unchanged.
        int r = n;
        while (r % 2 == 0) r /= 2;
        while (r % 3 == 0) r /= 3;
        while (r % 5 == 0) r /= 5;
        if (r <= 1) return n;
        n++;
      }
    }
  }
}
