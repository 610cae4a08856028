// Stand-in for the host's format-information names the custom forms read statically (SyreRa.EDGE.FormatInfo): the row
// id columns that link EDD records.
namespace SyreRa.EDGE
{
	public static partial class FormatInfo
	{
		public static string EDGE_rowID => FormatInfoEQEDD.EDGE_rowID;

		public static string EDGE_parent_rowID => FormatInfoEQEDD.EDGE_parent_rowID;
	}
}
