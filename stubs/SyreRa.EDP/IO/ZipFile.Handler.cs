// Stand-in for the data engine's zipped EDD loader (SyreRa.EDP.IO.ZipFile): each entry named
// <table>.<ext> is read as a delimited text file into that table.
using System.IO;
using System.IO.Compression;

namespace SyreRa.EDP.IO
{
	public static partial class ZipFile
	{
		public static bool LoadFile(string filename, EddFormatDefinition efd)
		{
			bool loaded = false;
			string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
			System.IO.Compression.ZipFile.ExtractToDirectory(filename, dir);
			try
			{
				foreach (string entry in Directory.GetFiles(dir, "*", SearchOption.AllDirectories))
				{
					string name = Path.GetFileNameWithoutExtension(entry);
					if (efd.Tables.Contains(name))
						loaded |= TextFile.LoadFile(entry, efd.GetTable(name), Path.GetExtension(entry).ToLower() == ".csv" ? ',' : '\t', '"');
				}
			}
			finally
			{
				Directory.Delete(dir, true);
			}
			return loaded;
		}
	}
}
