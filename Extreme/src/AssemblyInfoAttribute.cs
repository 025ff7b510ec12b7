/*
 * Defines a repeatable assembly- or module-level attribute whose constructor discards its string
 * argument.
 */
namespace Extreme
{
	[System.AttributeUsage(System.AttributeTargets.Assembly | System.AttributeTargets.Module, AllowMultiple=true)]
	internal class AssemblyInfoAttribute : System.Attribute
	{
		public AssemblyInfoAttribute(string str) { }
	}


}
