// Stand-in for the host's format information (SyreRa.EDGE.IFormatInfo): the table linking samples to their chain of
// custody and planned (SPM) samples.
namespace SyreRa.EDGE
{
	public partial interface IFormatInfo
	{
		string GetSPMSampleCOCTableKey();
	}
}
