/*
 * Picks pivot positions for a revised simplex solver whose vectors, bounds and tolerances live on
 * the simplexMethod object inherited from RatioTest. PrimalTest scans the nonzeros of brm, and
 * DualTest scans the nonzeros of a given normal vector against dual values. Both run two passes:
 * the first finds the smallest ratio with bounds widened by tolerances, and the second picks the
 * entry with the largest magnitude coefficient among those whose exact ratio does not exceed that
 * minimum. When simplexMethod.bsm is set, DualTest hands off to BoundFlippingTest, which walks
 * ratios through a priority queue while a residual stays non-negative. The candidate list and the
 * queue are instance fields reused by each call.
 */
using System;
using System.Collections.Generic;

namespace Extreme
{
    internal class DualRatioTest : RatioTest
    {

        /// <summary>
        /// Created on the first BoundFlippingTest call, with the normal vector's nonzero count as
        /// its capacity, then cleared and refilled on each call. It holds each eligible variable
        /// index keyed by its relaxed ratio.
        /// </summary>
        PriorityQueue<double, int> ratioQueue;

        /// <summary>
        /// Holds positions into the normal vector's stored-entry arrays, not variable indices, for
        /// entries that passed DualTest's first pass. It is cleared at the start of every DualTest
        /// and read back through the same Indexes and Values arrays in the second pass.
        /// </summary>
        List<int> candidates = new List<int>();


        /// <summary>
        /// All ratio logic reads its vectors, bounds and tolerances through the RevisedSimplex
        /// handed to the base class.
        /// </summary>
        public DualRatioTest(RevisedSimplex pool)
            : base(pool)
        {
        }


static Extreme.Statistics.Random.ExtendedRandom sharedRandom = 
	new Extreme.Statistics.Random.MersenneTwister()
		.AsParallel();




        /// <summary>
        /// Returns the basic index to leave, or -1 when no nonzero of brm gives a ratio at or below
        /// the starting limit. nonbasicStatus is always set to O. The sign reverses the direction
        /// of movement when the entering variable's status is BB.
        /// </summary>
        public override int PrimalTest(SimplexBasis state, int normalIndex, out SimplexVariableStatus nonbasicStatus)
        {
            int indexOfBasicVariableToLeave = -1;
            int count = state.get_RowCount();
            nonbasicStatus = SimplexVariableStatus.O;
            // Starting limit: a row only wins if its ratio does not exceed this difference for the
            // entering index, so -1 results when no row does.
            double minArgument = simplexMethod.brh[normalIndex] - simplexMethod.brg[normalIndex];
            double sign = (state.GetState(normalIndex) == SimplexVariableStatus.BB ? -1 : +1);
            double normSquared = simplexMethod.brl.Norm();

            foreach (var pair in simplexMethod.brm.NonzeroComponents)
            {
                int basicIndex = pair.Index;
                double delta = pair.Value * sign;

                // Entries below absoluteTolerance are treated as zero pivots and can never leave.
                if (Math.Abs(delta) < absoluteTolerance)
                    continue;

                // First pass: each bound is pushed outward by absoluteTolerance plus
                // relativeTolerance times its magnitude, so the ratio comes out slightly larger
                // than the exact one. A negative delta measures the distance to brs, a positive
                // one the distance to brt. Example: brl - brt = 4 with delta = 2 gives a ratio
                // just above 2.
                double argument = delta < 0
                    ? (simplexMethod.brl.GetValue(basicIndex) - simplexMethod.brs.GetValue(basicIndex) - absoluteTolerance -
                        relativeTolerance * Math.Abs(simplexMethod.brs.GetValue(basicIndex))) / delta
                    : (simplexMethod.brl.GetValue(basicIndex) - simplexMethod.brt.GetValue(basicIndex) + absoluteTolerance +
                        relativeTolerance * Math.Abs(simplexMethod.brt.GetValue(basicIndex))) / delta;
                // A clearly negative ratio is skipped. After more than 100 basis updates, the
                // basis is also flagged with MarkStale.
                if (argument < -normSquared * absoluteTolerance)
                {
                    // Shouldn't happen, but it likely means that we suffer from
                    // numerical instability, in any case: retry.
                    if (simplexMethod.get_Basis().get_UpdateCount() > 100)
                        simplexMethod.get_Basis().MarkStale();
                    continue;
                }
                else if (argument <= minArgument)
                {
                    indexOfBasicVariableToLeave = basicIndex;
                    minArgument = argument;
                }
            }

            // Among the candidates that reach the minimum ratio, prefer the one
            // with the largest pivot element.
            double maxDelta = 0.0;
            // Second pass with exact, unwidened bounds. Widening only enlarges a ratio, so the
            // first-pass winner still satisfies argument <= minArgument here; the largest |delta|
            // among such rows replaces it.
            foreach (var pair in simplexMethod.brm.NonzeroComponents)
            {
                int basicIndex = pair.Index;
                double delta = pair.Value * sign;
                if (Math.Abs(delta) < absoluteTolerance)
                    continue;
                double argument = delta < 0
                    ? (simplexMethod.brl.GetValue(basicIndex) - simplexMethod.brs.GetValue(basicIndex)) / delta
                    : (simplexMethod.brl.GetValue(basicIndex) - simplexMethod.brt.GetValue(basicIndex)) / delta;

                if (argument <= minArgument && Math.Abs(delta) > maxDelta)
                {
                    indexOfBasicVariableToLeave = basicIndex;
                    maxDelta = Math.Abs(delta);
                }
            }
            return indexOfBasicVariableToLeave;
        }

        /// <summary>
        /// Bound-flipping ratio test. Returns the variable index at which the dual step stops, with
        /// ratio left at 0 and -1 returned when nothing is eligible or the residual starts
        /// negative.
        /// </summary>
        public int BoundFlippingTest(
        SimplexBasis state,
        SimplexVariableStatus variableBound,
        double residual,
        Extreme.Mathematics.LinearAlgebra.DenseVector dualVector,
        Extreme.Mathematics.LinearAlgebra.SparseVector normalVector,
        out double ratio)
        {
            ratio = 0.0;

            double tolerance = simplexMethod.get_DualTolerance();

            SimplexVariableStatus[] varToBounds = ((BasisVariableStates)state).O;
            int leaving = -1;
            // Coefficient if the value that the slack variable must assume to
            // reach its target bound.
            double sign = (variableBound == SimplexVariableStatus.BB ? 1 : -1);

            // After this, residual is the amount left before the target bound is passed; each
            // breakpoint passed below uses up part of it.
            residual *= sign;

            // Both vectors are sparse, but the normal vector has few elements, so
            // we iterate over it and look at the dense vector only on the index
            // in the sparse vector to be actually efficient.
            double maxRatio = Double.MaxValue;
            // The queue is allocated once and reused, so its initial capacity comes from the first
            // call's nonzero count.
            if (object.ReferenceEquals(ratioQueue, null))
            {
                ratioQueue = new PriorityQueue<double, int>(normalVector.NonzeroCount);
            }
            // Collect the ones that could possibly be zero.
            ratioQueue.Clear();
            foreach (var pair in normalVector.NonzeroComponents)
            {
                int basicIndex = pair.Index;
                // Statuses O and Z never take part in the test.
                SimplexVariableStatus varBound = varToBounds[basicIndex];
                if (varBound == SimplexVariableStatus.O ||
                    varBound == SimplexVariableStatus.Z)
                    continue;

                double coefficient = sign * pair.Value;

                // An AB entry only counts with a positive signed coefficient, and a BB entry only
                // with a negative one.
                if (varBound == SimplexVariableStatus.AB && coefficient <= 0.0 ||
                    varBound == SimplexVariableStatus.BB && coefficient >= 0.0)
                    continue;

                double r;
                // The dual value is shifted by tolerance in the direction of the coefficient's
                // sign. A dual value within tolerance of the wrong side therefore still gives a
                // ratio of zero or more.
                if (coefficient < 0.0)
                {
                    r = (dualVector.GetValue(basicIndex) - tolerance) / coefficient;
                }
                else
                {
                    r = (dualVector.GetValue(basicIndex) + tolerance) / coefficient;
                }

                ratioQueue.Enqueue(r, basicIndex);
                maxRatio = Math.Min(maxRatio, r);
            }

            // Exhaust all elements that could possibly be zero.
            while (ratioQueue.get_Count() > 0 && residual >= 0.0)
            {
                // Each dequeued index becomes the current choice and uses up its range brh - brg
                // times |coefficient| of the residual. The loop stops once the residual is
                // negative, so the last index dequeued is the one returned. Example: with residual
                // 5, a first breakpoint with range 2 and magnitude 1 leaves 3; a second with range
                // 4 and magnitude 1 leaves -1, so the second is returned.
                var pair = ratioQueue.Dequeue();
                leaving = pair.Value;
                residual -= (simplexMethod.brh[leaving] - simplexMethod.brg[leaving]) * Math.Abs(normalVector.GetValue(leaving));
            }

            if (leaving >= 0)
            {
                // The returned ratio uses the exact dual value, without the tolerance used for
                // ordering.
                ratio = sign * dualVector.GetValue(leaving) / normalVector.GetValue(leaving);
                // Ratios below 1e-14 are passed to simplexMethod.O, with the bound at 1.0 as its first
                // argument.
                if (ratio < 1e-14)
                    ratio = simplexMethod.O(1.0, leaving, ratio);
            }
            return leaving;
        }

        /// <summary>
        /// Returns the stopping variable index, or -1 when no entry qualifies. In that case ratio
        /// comes back as plus or minus Double.MaxValue after the final sign multiply. Returns -2
        /// when a status check finds a dual value on the wrong side of its bound.
        /// </summary>
        public override int DualTest(
            SimplexBasis state,
            SimplexVariableStatus variableBound,
            double residual,
            Extreme.Mathematics.LinearAlgebra.DenseVector dualVector,
            Extreme.Mathematics.LinearAlgebra.SparseVector normalVector,
            out double ratio)
        {
            // When bsm is set, the whole test is the bound-flipping variant, which uses neither
            // the pivot tolerance nor the status checks below.
            if (simplexMethod.bsm)
                return BoundFlippingTest(
        state,
        variableBound,
        residual,
        dualVector,
        normalVector,
        out ratio);

            SimplexVariableStatus[] varToBounds = ((BasisVariableStates)state).O;

            // Coefficients whose magnitude is at most besc are never pivots. tau is how negative
            // the final ratio may get before simplexMethod.O adjusts it.
            double besc = simplexMethod.get_PivotTolerance();
            double tau = simplexMethod.get_RelativeSlack();
            double tolerance = simplexMethod.get_DualTolerance();

            int leaving = -1;
            double sign = (variableBound == SimplexVariableStatus.BB ? 1 : -1);
            double maximumRatio = Double.PositiveInfinity;
            ratio = Double.MaxValue;

            // Entries are read straight from the dense storage array by variable index.
            double[] dualVectorArray = dualVector.StorageArray;

            // Collect the positions that qualify for the ratio test.
            candidates.Clear();

            // With SkipDualCheck, the two loops below are identical except that the status checks
            // returning -2 are left out.
            bool skipStatusCheck = simplexMethod.get_SkipDualCheck();
            // Beg and End bound the stored entries in Indexes and Values; candidates keeps
            // positions j between them.
            SparseArray<double> storage = ((ISparseVector<double>)normalVector).GetStoredEntries();
            int start = storage.Beg;
            int count = storage.End;
            int[] indices = storage.Indexes;
            double[] values = storage.Values;

            // Both vectors are sparse, but the normal vector has few elements, so
            // we iterate over it and look at the dense vector only on the index
            // in the sparse vector to be actually efficient.
            if (skipStatusCheck)
            {
                for (int j = start; j < count; ++j)
                {
                    int index = indices[j];
                    var varBound = varToBounds[index];
                    if (varBound == SimplexVariableStatus.O ||
                        varBound == SimplexVariableStatus.Z)
                        continue;

                    double coefficient = sign * values[j];

                    if (Math.Abs(coefficient) <= besc)
                        continue;

                    double delta = 0.0;

                    // A positive coefficient is blocked by a BB status and a negative one by AB.
                    // The dual value is shifted by tolerance so that the relaxed ratio is never
                    // below the exact one.
                    if (coefficient > 0.0)
                    {
                        if (varBound == SimplexVariableStatus.BB)
                            continue;
                        delta = (dualVectorArray[index] + tolerance) / coefficient;
                    }
                    else
                    {
                        if (varBound == SimplexVariableStatus.AB)
                            continue;
                        delta = (dualVectorArray[index] - tolerance) / coefficient;
                    }

                    // The bound is lowered whenever a new ratio falls below it, so it ends at the
                    // smallest relaxed ratio.
                    if (delta < maximumRatio)
                        maximumRatio = delta;

                    candidates.Add(j);
                }
            }
            else
            {
                for (int j = start; j < count; ++j)
                {
                    int index = indices[j];
                    var varBound = varToBounds[index];
                    // Any status other than O and Z must have a dual value within tolerance of its
                    // feasible sign: V near zero, AB not below -tolerance, BB not above tolerance.
                    // A violation aborts with -2 and leaves ratio at Double.MaxValue.
                    switch (varBound)
                    {
                        case SimplexVariableStatus.O:
                        case SimplexVariableStatus.Z:
                            continue;
                        case SimplexVariableStatus.V:
                            // Impossible by construction.
                            if (Math.Abs(dualVectorArray[index]) > tolerance)
                                return (-2);
                            break;
                        case SimplexVariableStatus.AB:
                            // Impossible by construction.
                            if (dualVectorArray[index] < -tolerance)
                                return (-2);
                            break;
                        case SimplexVariableStatus.BB:
                            // Impossible by construction.
                            if (dualVectorArray[index] > tolerance)
                                return (-2);
                            break;
                    }

                    double coefficient = sign * values[j];

                    if (Math.Abs(coefficient) <= besc)
                        continue;

                    double delta = 0.0;

                    if (coefficient > 0.0)
                    {
                        if (varBound == SimplexVariableStatus.BB)
                            continue;
                        delta = (dualVectorArray[index] + tolerance) / coefficient;
                    }
                    else
                    {
                        if (varBound == SimplexVariableStatus.AB)
                            continue;
                        delta = (dualVectorArray[index] - tolerance) / coefficient;
                    }

                    if (delta < maximumRatio)
                        maximumRatio = delta;

                    candidates.Add(j);
                }
            }

            // Second pass with exact ratios. A candidate wins if its ratio does not exceed the
            // smallest relaxed ratio and its |coefficient| is at least the best so far, so ties in
            // magnitude go to the later entry. Example: with tolerance 1e-7, entries (d 0.4,
            // coefficient 2) and (d -0.8, coefficient -4) give relaxed ratios 0.20000005 and
            // 0.200000025. Both exact ratios are 0.2, and the second wins with its larger
            // coefficient.
            double maximumCoefficient = 0.0;
            ratio = Double.MaxValue;
            foreach (int j in candidates)
            {
                int index = indices[j];
                double coefficient = sign * values[j];
                // Prefer the largest pivot element among the eligible candidates.
                if (Math.Abs(coefficient) < maximumCoefficient)
                    continue;
                var delta = dualVectorArray[index] / coefficient;
                if (delta <= maximumRatio)
                {
                    ratio = delta;
                    leaving = index;

                    maximumCoefficient = Math.Abs(coefficient);
                }
            }

            // A noticeably negative ratio means infeasible duals; simplexMethod.O is used to adjust it
            // before the sign is put back.
            if (ratio < -tau)
            {
                ratio = simplexMethod.O(sign, leaving, ratio);
            }
            // The ratio was computed on sign-adjusted coefficients, so multiplying by sign returns
            // it to the orientation of the unsigned normal vector.
            ratio *= sign;
            return (leaving);
        }
    }
}
