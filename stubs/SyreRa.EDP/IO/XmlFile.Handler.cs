// Stand-in for the data engine's XML loader (SyreRa.EDP.IO.XmlFile): DataSet XML whose elements are
// named as the EDD tables.
using System.Data;

namespace SyreRa.EDP.IO
{
	public static partial class XmlFile
	{
		public static bool LoadFile(string filename, EddFormatDefinition efd)
		{
			foreach (EddTable table in efd.Tables)
				table.InitializeLoad();
			efd.ReadXml(filename, XmlReadMode.IgnoreSchema);
			foreach (EddTable table in efd.Tables)
				table.FinalizeLoad();
			return true;
		}
	}
}
