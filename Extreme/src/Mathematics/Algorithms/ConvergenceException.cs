namespace Extreme.Mathematics.Algorithms
{
    using System;

    /// <summary>
    /// The exception thrown when an iterative algorithm does not converge.
    /// </summary>
    [Serializable]
    public class ConvergenceException : Exception
    {
        public ConvergenceException()
        { }

        public ConvergenceException(string message)
            : base(message)
        { }
    }
}
