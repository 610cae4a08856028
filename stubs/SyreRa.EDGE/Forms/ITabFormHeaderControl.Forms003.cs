// Stand-in for the host's tab header control interface (SyreRa.EDGE.Forms.ITabFormHeaderControl): a header a tab shows
// above its content, told the selected record.
using System.Data;

namespace SyreRa.EDGE.Forms
{
	public partial interface ITabFormHeaderControl
	{
		void UpdateControl(DataRow masterRow, Format format);
	}
}
