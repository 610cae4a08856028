// Stand-in for the host's string resources (SyreRa.EDGE.My.Resources.Resources): the captions the sensor utility reads.
namespace SyreRa.EDGE.My.Resources
{
	public partial class Resources
	{
		public static string Closes { get { return "Close"; } }
		public static string RefreshList { get { return "Refresh List"; } }
		public static string Disconnect { get { return "Disconnect"; } }
		public static string Connect { get { return "Connect"; } }
		public static string SensorControl { get { return "Sensor Control"; } }
		public static string ReceivedData { get { return "Received Data"; } }
		public static string Hide { get { return "Hide"; } }
		public static string Importss { get { return "Import"; } }
	}
}
