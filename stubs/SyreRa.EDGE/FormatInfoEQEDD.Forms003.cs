// Stand-in for the host's base of a format's information object (SyreRa.EDGE.FormatInfoEQEDD): the sample chain of
// custody (SPM) table.
namespace SyreRa.EDGE
{
	public partial class FormatInfoEQEDD
	{
		public const string TABLE_SampleCOCSPM = "SampleCOCSPM_v1";

		public virtual string GetSPMSampleCOCTableKey() => TABLE_SampleCOCSPM;
	}
}
