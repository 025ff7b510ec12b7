namespace Extreme.Mathematics
{
    /// <summary>
    /// Holds the outcome of a run of an iterative algorithm: the result, how the run ended,
    /// the estimated error and what the run used.
    /// </summary>
    /// <typeparam name="T">The type of the result.</typeparam>
    public class SolutionReport<T>
    {
        private T result;
        private AlgorithmStatus status;
        private double estimatedError = double.NaN;
        private int iterationsNeeded;
        private int evaluationsNeeded;

        /// <summary>Gets the result of the algorithm.</summary>
        public T Result
        {
            get { return result; }
            internal set { result = value; }
        }

        /// <summary>Gets how the algorithm ended.</summary>
        public AlgorithmStatus Status
        {
            get { return status; }
            internal set { status = value; }
        }

        /// <summary>Gets the estimated error of the result.</summary>
        public double EstimatedError
        {
            get { return estimatedError; }
            internal set { estimatedError = value; }
        }

        /// <summary>Gets the number of iterations that were run.</summary>
        public int IterationsNeeded
        {
            get { return iterationsNeeded; }
            internal set { iterationsNeeded = value; }
        }

        /// <summary>Gets the number of function evaluations that were used.</summary>
        public int EvaluationsNeeded
        {
            get { return evaluationsNeeded; }
            internal set { evaluationsNeeded = value; }
        }
    }
}
