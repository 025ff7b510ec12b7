namespace Extreme.Mathematics
{
    /// <summary>
    /// Marks an object that can give a text summary of itself (a matrix, a data frame, a model
    /// or a test).
    /// </summary>
    public interface ISummarizable
    {
    }
}
