// Stand-in for the data engine's format definition (SyreRa.EDP.EddFormatDefinition): whether a row of one of its
// tables is a comment row.
using System.Data;

namespace SyreRa.EDP
{
	public partial class EddFormatDefinition
	{
		public bool IsCommentRow(DataRow row)
		{
			return (row?.Table as EddTable)?.IsCommentRow(row) ?? false;
		}
	}
}
