namespace Extreme;

/// <summary>
/// Base class for an implementation's capabilities.
/// </summary>
public interface IImplementation: IParallelized {
	/// <summary>
	/// Gets the implementation's name.
	/// </summary>
	/// <value>A <see cref="System.String"/> value that identifies a specific implementation.</value>
	/// <remarks>The combination of <see cref="ImplementedType"/>, <see cref="Platform"/> and
	/// <see cref="Name"/> values must be unique.</remarks>
	string Name { get; }
	/// <summary>
	/// Gets the <see cref="System.Reflection.ProcessorArchitecture"/> value this implementation
	/// supports.
	/// </summary>
	/// <value>A <see cref="System.Reflection.ProcessorArchitecture"/> value.</value>
	/// <remarks>The combination of <see cref="ImplementedType"/>, <see cref="Platform"/> and
	/// <see cref="Name"/> values must be unique.</remarks>
	System.Reflection.ProcessorArchitecture Platform { get; }

	/// <summary>
	/// Gets the type this instance is implementing.
	/// </summary>
	/// <value>A <see cref="System.Type"/> value.</value>
	/// <remarks>The combination of <see cref="ImplementedType"/>, <see cref="Platform"/> and
	/// <see cref="Name"/> values must be unique.</remarks>
	System.Type ImplementedType { get; }
}

public interface IParallelized {
	int MaxDegreeOfParallelism { set; get; }
	bool HasSharedDegreeOfParallelism { get; }
}
