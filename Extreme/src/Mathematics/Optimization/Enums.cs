namespace Extreme.Mathematics.Optimization
{

    /// <summary>
    /// Specifies the method to use for conjugate gradient optimization.
    /// </summary>
    public enum ConjugateGradientMethod
    {
        /// <summary>
        /// The Fletcher-Reeves method.
        /// </summary>
        FletcherReeves,

        /// <summary>
        /// The Polak-Ribière method.
        /// </summary>
        PolakRibiere,

        /// <summary>
        /// The positive Polak-Ribière method.
        /// </summary>
        PositivePolakRibiere,
    }

    /// <summary>
    /// Specifies the type of a constraint.
    /// </summary>
    public enum ConstraintType
    {
        /// <summary>
        /// The constraint is of the greater-than-or-equal type.
        /// </summary>
        GreaterThanOrEqual,
        
        /// <summary>
        /// The constraint is of the less-than-or-equal type.
        /// </summary>
        LessThanOrEqual,
        
        /// <summary>
        /// The constraint is of the equal type.
        /// </summary>
        Equal
    }

    /// <summary>
    /// Specifies the type of extremum (maximum or minimum).
    /// </summary>
    public enum ExtremumType
    {
        /// <summary>
        /// A mathematical minimum.
        /// </summary>
        Minimum,
        
        /// <summary>
        /// A mathematical maximum.
        /// </summary>
        Maximum
    }

    /// <summary>
    /// Defines the goal of the optimization.
    /// </summary>
    public enum OptimizationGoal
    {
        /// <summary>
        /// Retrieves only an optimal solution.
        /// </summary>
        FirstOptimalSolution,
        
        /// <summary>
        /// Retrieves only a feasible solution.
        /// </summary>
        FirstFeasibleSolution,
        
        /// <summary>
        /// Retrieves a feasible solution with objective in a specified range.
        /// </summary>
        FirstFeasibleSolutionInRange,
        
        /// <summary>
        /// Retrieves all optimal solutions.
        /// </summary>
        AllOptimalSolutions
    }
    
    /// <summary>
    /// Specifies the status of an optimization model.
    /// </summary>
    public enum OptimizationModelStatus 
    {
        /// <summary>
        /// The status of the optimization model is unknown.
        /// </summary>
        Unknown,
        
        /// <summary>
        /// The model is feasible, but an optimal solution is not yet known.
        /// </summary>
        Feasible,

        /// <summary>
        /// The model is infeasible.
        /// </summary>
        Infeasible,

        /// <summary>
        /// The dual model is feasible.
        /// </summary>
        DualFeasible,

        /// <summary>
        /// An optimal feasible solution has been found.
        /// </summary>
        Optimal,

        /// <summary>
        /// The model is unbounded (but the dual model may be infeasible).
        /// </summary>
        Unbounded,

        /// <summary>
        /// The dual model is unbounded (but the model may be infeasible).
        /// </summary>
        DualUnbounded,

        /// <summary>
        /// The model has invalid data or structure.
        /// </summary>
        Invalid,

        /// <summary>
        /// The dual model is infeasible.
        /// </summary>
        DualInfeasible,

        /// <summary>
        /// The dual model may be unbounded.
        /// </summary>
        MaybeDualUnbounded
    }

    /// <summary>
    /// Selects the update formula for the approximate Hessian in quasi-Newton optimization.
    /// </summary>
    public enum QuasiNewtonMethod
    {
        /// <summary>
        /// Values are implicit: Bfgs is 0 and Dfp is 1, so inserting a member shifts the later
        /// values.
        /// </summary>
        Bfgs,
        Dfp,
    }
}
