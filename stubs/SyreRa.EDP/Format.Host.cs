// Stand-in for the host program's open format (SyreRa.EDGE.Format): the format's information object (its FormatInfo),
// which the host creates from the format's plug-in when it opens the format.
namespace SyreRa.EDGE
{
	public partial class Format
	{
		public IFormatInfo FormatInfo { get; set; }
	}

	/// <summary>Stand-in for the host's format information: the key tables and columns of the format.</summary>
	public partial interface IFormatInfo
	{
		string GetTaskCodeKey();

		string GetSPMTaskColKey();

		string GetLocationTableKey();

		string GetLocationColKey();

		string GetLocationName();
	}

	public partial class FormatConfig
	{
		/// <summary>The file-attachment settings (FormatFile rows) of a table.</summary>
		public System.Data.DataRow[] GetFileAttachementInfo(string table)
		{
			return Tables["FormatFile"].Select("table = '" + table.Replace("'", "''") + "'");
		}
	}
}
