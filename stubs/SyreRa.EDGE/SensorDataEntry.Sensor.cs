// Stand-in for the host's sensor reading (SyreRa.EDGE.SensorDataEntry): the sensor, the time and the (name, value, units) list.
using System;
using System.Collections.Generic;
using System.Linq;

namespace SyreRa.EDGE
{
	public partial class SensorDataEntry
	{
		public partial class Reading
		{
			public string Name;
			public string Value;
			public string Units;
		}

		public SensorDataEntry(ref Sensor sensor)
		{
			Sensor = sensor;
			Time = DateTime.Now;
			Entries = new List<Reading>();
		}

		public Sensor Sensor { get; private set; }
		public DateTime Time { get; private set; }
		public List<Reading> Entries { get; private set; }

		public void AddEntry(string name, string value, string units)
		{
			Entries.Add(new Reading { Name = name, Value = value, Units = units });
		}

		public override string ToString()
		{
			return string.Join(", ", Entries.Select(r => (r.Name + " " + r.Value + " " + r.Units).Trim()));
		}
	}
}
