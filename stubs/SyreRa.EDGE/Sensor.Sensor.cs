// Stand-in for the host's sensor description (SyreRa.EDGE.Sensor).
namespace SyreRa.EDGE
{
	public partial class Sensor
	{
		public string Name { get; set; }
	}
}
