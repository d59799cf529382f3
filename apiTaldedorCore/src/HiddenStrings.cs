/// <summary>
/// The obfuscator's string decoder that the code calls (StringTable.a). The texts it hid are not in
/// the repository and are not decoded: each call returns an opaque value made from its argument, so
/// a job that needs a hidden string stays broken.
/// </summary>
internal static class StringTable
{
	internal static string a(int id)
	{
		return id.ToString();
	}
}
