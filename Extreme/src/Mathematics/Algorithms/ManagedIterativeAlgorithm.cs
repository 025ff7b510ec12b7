using System;
using System.Collections.Generic;

namespace Extreme.Mathematics.Algorithms
{
    /// <summary>
    /// Base of the iterative algorithms written in managed code: <see cref="Run"/> calls
    /// <see cref="OnInit"/>, then <see cref="Iterate"/> until a convergence test passes, the
    /// algorithm reports its own end, or a limit is reached.
    /// </summary>
    /// <typeparam name="T">The type of the result.</typeparam>
    public abstract class ManagedIterativeAlgorithm<T> : IterativeAlgorithm
    {
        private readonly List<SimpleConvergenceTest> convergenceTests = new List<SimpleConvergenceTest>();
        private SolutionReport<T> solutionReport;
        private int maxIterations = 1000;
        private int maxEvaluations = int.MaxValue;
        private int iterationsNeeded;
        private int evaluationsNeeded;

        /// <summary>Gets the tests that decide convergence, in the order they run.</summary>
        public IList<SimpleConvergenceTest> ConvergenceTests
        {
            get { return convergenceTests; }
        }

        /// <summary>Gets the report of the last run.</summary>
        public SolutionReport<T> SolutionReport
        {
            // An algorithm that solves in one call, outside Run, fills the report it finds here.
            get
            {
                if (solutionReport == null)
                    solutionReport = CreateSolutionReport();
                return solutionReport;
            }
        }

        /// <summary>Gets how the algorithm stands.</summary>
        public AlgorithmStatus Status
        {
            get { return solutionReport == null ? AlgorithmStatus.NoResult : solutionReport.Status; }
        }

        /// <summary>Gets the estimated error of the last result.</summary>
        public double EstimatedError
        {
            get { return solutionReport == null ? double.NaN : solutionReport.EstimatedError; }
        }

        /// <summary>Gets or sets the maximum number of iterations.</summary>
        public override int MaxIterations
        {
            get { return maxIterations; }
            set
            {
                if (Status == AlgorithmStatus.Busy)
                    throw AlgorithmException.CantSetPropertyWhileBusy();
                maxIterations = value;
            }
        }

        /// <summary>Gets or sets the maximum number of function evaluations.</summary>
        public int MaxEvaluations
        {
            get { return maxEvaluations; }
            set
            {
                if (Status == AlgorithmStatus.Busy)
                    throw AlgorithmException.CantSetPropertyWhileBusy();
                maxEvaluations = value;
            }
        }

        /// <summary>Gets the number of iterations of the last run.</summary>
        public override int IterationsNeeded
        {
            get { return iterationsNeeded; }
        }

        /// <summary>Gets the number of function evaluations of the last run.</summary>
        public int EvaluationsNeeded
        {
            get { return evaluationsNeeded; }
        }

        /// <summary>Gets the number of function evaluations left.</summary>
        public int EvaluationsRemaining
        {
            get { return maxEvaluations - evaluationsNeeded; }
        }

        /// <summary>Counts one function evaluation.</summary>
        protected void IncrementEvaluations()
        {
            evaluationsNeeded++;
        }

        /// <summary>Counts the given number of function evaluations.</summary>
        protected void IncrementEvaluations(int count)
        {
            evaluationsNeeded += count;
        }

        /// <summary>Makes the report that a run fills in.</summary>
        protected virtual SolutionReport<T> CreateSolutionReport()
        {
            return new SolutionReport<T>();
        }

        /// <summary>Runs before the first iteration.</summary>
        protected virtual void OnInit() { }

        /// <summary>Performs one iteration.</summary>
        protected abstract void Iterate();

        /// <summary>Runs when the algorithm has converged.</summary>
        protected virtual void OnConvergence() { }

        /// <summary>Ends the run with a result within the tolerance.</summary>
        protected void ReportSuccess(T solution, double estimatedError)
        {
            ReportFailure(solution, estimatedError, AlgorithmStatus.Converged);
        }

        /// <summary>Ends the run with the given status.</summary>
        protected void ReportFailure(T solution, double estimatedError, AlgorithmStatus status)
        {
            solutionReport.Result = solution;
            solutionReport.EstimatedError = estimatedError;
            solutionReport.Status = status;
        }

        /// <summary>
        /// Runs the algorithm and returns its report.
        /// </summary>
        public SolutionReport<T> Run()
        {
            solutionReport = CreateSolutionReport();
            solutionReport.Status = AlgorithmStatus.Busy;
            iterationsNeeded = 0;
            evaluationsNeeded = 0;
            try
            {
                OnInit();
                while (solutionReport.Status == AlgorithmStatus.Busy)
                {
                    Iterate();
                    iterationsNeeded++;
                    if (solutionReport.Status != AlgorithmStatus.Busy)
                        break;
                    foreach (SimpleConvergenceTest test in convergenceTests)
                    {
                        AlgorithmStatus status = test.TestConvergence();
                        if (status != AlgorithmStatus.Busy)
                        {
                            solutionReport.Status = status;
                            solutionReport.EstimatedError = test.Error;
                            break;
                        }
                    }
                    if (solutionReport.Status != AlgorithmStatus.Busy)
                        break;
                    if (iterationsNeeded >= maxIterations)
                        solutionReport.Status = AlgorithmStatus.IterationLimitExceeded;
                    else if (evaluationsNeeded >= maxEvaluations)
                        solutionReport.Status = AlgorithmStatus.EvaluationLimitExceeded;
                }
                if (solutionReport.Status == AlgorithmStatus.Converged)
                    OnConvergence();
            }
            finally
            {
                if (solutionReport.Status == AlgorithmStatus.Busy)
                    solutionReport.Status = AlgorithmStatus.NoResult;
                solutionReport.IterationsNeeded = iterationsNeeded;
                solutionReport.EvaluationsNeeded = evaluationsNeeded;
            }
            return solutionReport;
        }
    }
}
