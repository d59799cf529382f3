using System.Reflection;

/// <summary>
/// The obfuscator's packed assemblies: b returns the embedded assembly of that name, or null when
/// none is packed. Nothing is packed in this build, so AssemblyResolver falls back to Assembly.Load.
/// </summary>
internal static class k
{
	internal static Assembly b(string name)
	{
		return null;
	}
}
