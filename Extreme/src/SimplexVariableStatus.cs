namespace Extreme
{
    /// <summary>
    /// Where a variable of the simplex method stands: in the basis, fixed, free (nonbasic at zero),
    /// or nonbasic at its lower or upper bound.
    /// </summary>
    internal enum SimplexVariableStatus
    {
        O,
        Z,
        V,
        AB,
        BB
    }
}
