namespace Extreme
{
    /// <summary>
    /// Computes a value on demand; IEvaluatorFactory<A> (Enums.cs) creates one.
    /// </summary>
    internal delegate A Evaluator<A>();
}
