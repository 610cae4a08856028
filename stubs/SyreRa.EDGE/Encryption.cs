// Stand-in for the host's schema encryption (SyreRa.EDGE.Helpers.Encryption). Encrypted (.xse) schemas are not decoded here;
// only plain .xsd schemas are supported.
using System;
using System.IO;

namespace SyreRa.EDGE.Helpers
{
	public static partial class Encryption
	{
		public static string DecryptString(Stream stream)
		{
			throw new NotSupportedException("Encrypted schemas (.xse) are not supported; use a plain .xsd schema.");
		}

		public static Stream EncryptStream(Stream stream)
		{
			throw new NotSupportedException("Encrypted schemas (.xse) are not supported; use a plain .xsd schema.");
		}
	}
}
