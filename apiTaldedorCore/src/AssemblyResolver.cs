/*
 * Answers AppDomain resource-resolve requests raised by this same assembly, mapping the requested
 * name to an entry that loads an assembly. The name table is parsed once, on the first such
 * request, under a lock on the assembly object. RegisterResourceResolve must run before any
 * request reaches the handler.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Threading;

internal static partial class AssemblyResolver
{
	private sealed partial class AssemblyEntry
	{
		private readonly string assemblyName;

		private volatile Assembly assembly;

		internal AssemblyEntry(string name)
		{
			assemblyName = name;
		}

		private static Assembly LoadAssembly(string name)
		{
			// k.b is tried first; Assembly.Load is used only when it gives null.
			Assembly result = k.b(name);
			if (result == null)
			{
				result = Assembly.Load(name);
			}
			return result;
		}
	}

	private static readonly Assembly ownAssembly;

	private static volatile Dictionary<string, AssemblyEntry> entries;

	static AssemblyResolver()
	{
		ownAssembly = typeof(AssemblyResolver).Assembly;
	}

	internal static void RegisterResourceResolve()
	{
		AppDomain.CurrentDomain.ResourceResolve += OnResourceResolve;
	}

	private static Assembly OnResourceResolve(object sender, ResolveEventArgs args)
	{
		if (args.RequestingAssembly != ownAssembly)
		{
			return null;
		}
		EnsureEntries();
		if (!entries.TryGetValue(args.Name, out AssemblyEntry entry))
		{
			return null;
		}
		return entry.GetAssembly();
	}

	private static void EnsureEntries()
	{
		if (entries == null)
		{
			Assembly lockObject = ownAssembly;
			Monitor.Enter(lockObject);
			try
			{
				if (entries == null)
				{
					string text = StringTable.a(-1128268210);
					string[] groups = text.Split(new char[1]
					{
						':'
					});
					Dictionary<string, AssemblyEntry> dictionary = new Dictionary<string, AssemblyEntry>(1, StringComparer.Ordinal);
					int i = 0;
					int count = groups.Length;
					while (i != count)
					{
						// Each ':' group reads name|key|key, so "A|x|y:B|z" maps x and y to one
						// shared A entry and z to B; a repeated key makes Add throw.
						string group = groups[i];
						string[] parts = group.Split(new char[1]
						{
							'|'
						});
						AssemblyEntry entry = new AssemblyEntry(parts[0]);
						int j = 1;
						while (j != parts.Length)
						{
							string key = parts[j];
							dictionary.Add(key, entry);
							j++;
						}
						i++;
					}
					// Assigned only when complete, so unlocked readers never see a partial
					// dictionary.
					entries = dictionary;
				}
			}
			finally
			{
				Monitor.Exit(lockObject);
			}
		}
	}
}
