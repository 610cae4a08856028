// Stand-in for the host's control-to-row binding interface (SyreRa.EDGE.IControlRowBinder): what the custom forms' controls call.
using System.Data;
using System.Windows.Forms;

namespace SyreRa.EDGE
{
	public partial interface IControlRowBinder
	{
		delegate void NoRowPresentForDataEntryEventHandler(ref IControlRowBinder sender, string value);

		event NoRowPresentForDataEntryEventHandler NoRowPresentForDataEntry;

		Control Control { get; }

		string TableName { get; }

		string ColumnName { get; }

		DataRow GetRow();

		void DisplayRows(ref DataRow[] rows);

		void PopulateRow(ref DataRow row);

		void Reset();
	}
}
