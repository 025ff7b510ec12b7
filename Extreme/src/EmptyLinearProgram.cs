namespace Extreme
{
    /// <summary>
    /// The empty linear program a simplex method holds when it has no program of its own.
    /// </summary>
    internal static class EmptyLinearProgram
    {
        internal static readonly LinearProgramModel Instance = new LinearProgramModel(0, 0, new double[0], new double[0], new double[0]);
    }
}
