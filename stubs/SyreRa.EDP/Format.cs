// Stand-in for the host program's open format (SyreRa.EDGE.Format). It lives in this assembly so that
// SyreRa.EDGE.Extra, which the host API references, can take it; host members go in partial files here.
using SyreRa.EDP;

namespace SyreRa.EDGE
{
	public partial class Format
	{
		public EddFormatDefinition Edd { get; set; }
	}
}
