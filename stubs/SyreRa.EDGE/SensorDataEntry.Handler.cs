// Stand-in for the host's sensor reading (SyreRa.EDGE.SensorDataEntry): a reading taken at a given time.
using System;
using System.Collections.Generic;

namespace SyreRa.EDGE
{
	public partial class SensorDataEntry
	{
		public SensorDataEntry(Sensor sensor, DateTime time)
		{
			Sensor = sensor;
			Time = time;
			Entries = new List<Reading>();
		}
	}
}
