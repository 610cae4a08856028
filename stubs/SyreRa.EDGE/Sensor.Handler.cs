// Stand-in for the host's sensor description (SyreRa.EDGE.Sensor): the row-count display switch.
namespace SyreRa.EDGE
{
	public partial class Sensor
	{
		public bool HideRowCount { get; set; }
	}
}
