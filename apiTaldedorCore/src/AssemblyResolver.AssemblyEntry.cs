using System.Reflection;

internal static partial class AssemblyResolver
{
	private sealed partial class AssemblyEntry
	{
		/// <summary>
		/// Loads the assembly on first use and keeps it in the volatile field for later lookups.
		/// </summary>
		internal Assembly GetAssembly()
		{
			if (assembly == null)
			{
				assembly = LoadAssembly(assemblyName);
			}
			return assembly;
		}
	}
}
