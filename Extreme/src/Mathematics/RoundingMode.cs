namespace Extreme.Mathematics
{
    /// <summary>How a value is rounded to a number of digits.</summary>
    public enum RoundingMode
    {
        /// <summary>To the nearest value.</summary>
        TowardsNearest
    }
}
