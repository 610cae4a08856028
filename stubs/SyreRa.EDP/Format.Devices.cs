// Stand-in for the host program's open format (SyreRa.EDGE.Format): the location key column, which the host
// takes from the format when it opens it (the device plug-ins map scans by it).
namespace SyreRa.EDGE
{
	public partial class Format
	{
		public string LocationColKey { get; set; }
	}
}
