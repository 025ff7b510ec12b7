/*
 * Decides whether an iterative algorithm has converged under its chosen ConvergenceCriterion,
 * either for one estimate with its error or for a bracketing interval. It also turns a failed
 * AlgorithmStatus into a thrown ConvergenceException. The tolerance tests only read the
 * algorithm's tolerances, iteration counts and criterion.
 */
using System;
using Extreme.Mathematics;

namespace Extreme.Mathematics.Algorithms
{
	public static class AlgorithmHelper
	{
		/// <summary>
		/// Compares the error with the absolute tolerance, with |x| times the relative tolerance,
		/// or with the larger of the two. With absolute 1e-8, relative 1e-6 and x = 100,
		/// WithinAnyTolerance allows errors up to 1e-4. A null algorithm throws
		/// ArgumentNullException.
		/// </summary>
		public static bool IsValueWithinTolerance(IterativeAlgorithm algorithm, double estimatedError, double x)
		{
			if (algorithm == null)
				throw new ArgumentNullException("algorithm");
			switch (algorithm.ConvergenceCriterion)
			{
				case ConvergenceCriterion.WithinAbsoluteTolerance:
					return Math.Abs(estimatedError) <= algorithm.AbsoluteTolerance;
				case ConvergenceCriterion.WithinRelativeTolerance:
					return Math.Abs(estimatedError) <= Math.Abs(x) * algorithm.RelativeTolerance;
				case ConvergenceCriterion.WithinAnyTolerance:
				{
					double tolerance = Math.Max(algorithm.AbsoluteTolerance, Math.Abs(x) * algorithm.RelativeTolerance);
					return Math.Abs(estimatedError) <= tolerance;
				}
				case ConvergenceCriterion.NumberOfIterations:
					// Under NumberOfIterations, convergence means the iteration budget is used up,
					// whatever the error.
					return algorithm.IterationsNeeded >= algorithm.MaxIterations;
			}
			throw ExceptionFactory.UnexpectedEnumValue("ConvergenceCriterion");
		}

		/// <summary>
		/// An inverted interval never converges and a zero-width one always does, before any
		/// tolerance is tested. The relative test compares twice the width with the sum of the
		/// magnitudes: [1, 1.000001] with relative tolerance 1e-6 passes, since 2e-6 &lt;=
		/// 2.000001e-6.
		/// </summary>
		public static bool IsIntervalWithinTolerance(IterativeAlgorithm algorithm, double lowerBound, double upperBound)
		{
			double scale;
			bool RV;
			if (algorithm == null) throw new ArgumentNullException("algorithm");
			if (algorithm.ConvergenceCriterion == ConvergenceCriterion.NumberOfIterations)
				RV = (algorithm.IterationsNeeded == algorithm.MaxIterations);
			else if (upperBound < lowerBound) RV = false;
			else if (upperBound == lowerBound) RV = true;
			else switch (algorithm.ConvergenceCriterion)
				{
					case ConvergenceCriterion.WithinAbsoluteTolerance:
						RV = Math.Abs(upperBound - lowerBound) <= algorithm.AbsoluteTolerance; break;
					case ConvergenceCriterion.WithinRelativeTolerance:
						scale = Math.Abs(upperBound) + Math.Abs(lowerBound);
						RV = Math.Abs(2 * (upperBound - lowerBound)) <= scale * algorithm.RelativeTolerance; break;
					case ConvergenceCriterion.WithinAnyTolerance:
						if (Math.Abs(upperBound - lowerBound) < algorithm.AbsoluteTolerance)
							RV = true;
						else
						{
							scale = Math.Abs(upperBound) + Math.Abs(lowerBound);
							RV = Math.Abs(2 * (upperBound - lowerBound)) <= scale * algorithm.RelativeTolerance;
						} break;
					case ConvergenceCriterion.NumberOfIterations:
						RV = algorithm.IterationsNeeded >= algorithm.MaxIterations; break;
					default:
						throw ExceptionFactory.UnexpectedEnumValue("ConvergenceCriterion");
				}
			return RV;
		}

		/// <summary>
		/// Every path throws despite the return type, and statuses without a mapped message give a
		/// ConvergenceException with no message.
		/// </summary>
		internal static ConvergenceException GetExceptionForStatus(AlgorithmStatus statusCode)
		{
			string message;
			switch (statusCode)
			{
				case AlgorithmStatus.IterationLimitExceeded:
					message = StringResources.GetString("codeIterationLimitExceeded"); break;
				case AlgorithmStatus.EvaluationLimitExceeded:
					message = StringResources.GetString("codeEvaluationLimitExceeded"); break;
				case AlgorithmStatus.BadFunction:
					message = StringResources.GetString("codeBadFunction"); break;
				case AlgorithmStatus.Divergent:
					message = StringResources.GetString("codeDivergent"); break;
				case AlgorithmStatus.RoundOffError:
					message = StringResources.GetString("codeRoundOffError"); break;
				case AlgorithmStatus.NoResult:
					message = StringResources.GetString("codeNoResult"); break;
				default:
					message = null; break;
			}
			if (message == null)
				throw new ConvergenceException();
			else
				throw new ConvergenceException(message);
		}
	}
}
