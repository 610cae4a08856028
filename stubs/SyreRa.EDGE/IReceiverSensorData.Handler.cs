// Stand-in for the host interface of a tab that takes sensor readings (SyreRa.EDGE.IReceiverSensorData): sample values by name.
using System.Collections.Generic;

namespace SyreRa.EDGE
{
	public partial interface IReceiverSensorData
	{
		void ReceiveSampleData(Dictionary<string, string> sampleData);
	}
}
