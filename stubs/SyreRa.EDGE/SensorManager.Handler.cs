// Stand-in for the host's sensor manager (SyreRa.EDGE.SensorManager): the sensors, by group.
using System.Collections.Generic;

namespace SyreRa.EDGE
{
	public partial class SensorManager
	{
		public partial class SensorGroup
		{
			private readonly List<Sensor> _sensors = new List<Sensor>();

			public string Name { get; set; }

			public List<Sensor> GetSensors()
			{
				return _sensors;
			}
		}

		private readonly List<SensorGroup> _groups = new List<SensorGroup>();

		public List<SensorGroup> GetSensorGroups()
		{
			return _groups;
		}
	}
}
