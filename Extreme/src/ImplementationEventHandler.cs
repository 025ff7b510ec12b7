namespace Extreme;

/// <summary>
/// Represents the method that handles the Changed event of an <see cref="Implementation&lt;T&gt;"/>.
/// </summary>
public delegate void ImplementationEventHandler<
    T>(object sender, ImplementationEventArgs<
    T> e) where T :
    IImplementation;
