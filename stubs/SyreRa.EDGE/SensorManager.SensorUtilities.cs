// Stand-in for the host's sensor manager (SyreRa.EDGE.SensorManager): the sensor utilities (SyreRa.EDGE.Sensors.*.dll
// beside the program) and their windows, which it keeps while they are only hidden.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;

namespace SyreRa.EDGE
{
	public partial class SensorManager
	{
		private readonly Dictionary<Sensor, Type> _utilityTypes = new Dictionary<Sensor, Type>();
		private readonly Dictionary<Sensor, ISensorUtility> _utilities = new Dictionary<Sensor, ISensorUtility>();
		private readonly HashSet<ISensorUtility> _demoUtilities = new HashSet<ISensorUtility>();

		/// <summary>Loads each SyreRa.EDGE.Sensors.&lt;Name&gt;.*.dll of the folder; its sensor utility becomes the sensor &lt;Name&gt;.</summary>
		public List<Sensor> LoadSensorUtilities(string folder)
		{
			List<Sensor> sensors = new List<Sensor>();
			foreach (string file in Directory.GetFiles(folder, "SyreRa.EDGE.Sensors.*.dll").OrderBy(f => f))
			{
				Type type = Assembly.LoadFrom(file).GetExportedTypes().FirstOrDefault(t => typeof(ISensorUtility).IsAssignableFrom(t) && !t.IsAbstract);
				if (type == null)
					continue;
				Sensor sensor = new Sensor { Name = Path.GetFileNameWithoutExtension(file).Split('.')[3] };
				_utilityTypes[sensor] = type;
				sensors.Add(sensor);
			}
			return sensors;
		}

		/// <summary>
		/// Shows the sensor's utility window for the receiver: the kept one, or a new one when it was closed or the demo
		/// choice changed.
		/// </summary>
		public ISensorUtility ShowSensorUtility(Sensor sensor, bool demo, IReceiverSensorData receiver)
		{
			ISensorUtility utility;
			if (_utilities.TryGetValue(sensor, out utility) && (utility.GetForm().IsDisposed || _demoUtilities.Contains(utility) != demo))
			{
				if (!utility.GetForm().IsDisposed)
					utility.GetForm().Close();
				_demoUtilities.Remove(utility);
				utility = null;
			}
			if (utility == null)
			{
				utility = (ISensorUtility)Activator.CreateInstance(_utilityTypes[sensor]);
				if (demo)
				{
					utility.EnableDemoMode();
					_demoUtilities.Add(utility);
				}
				_utilities[sensor] = utility;
			}
			utility.SetReceiver(ref receiver);
			utility.SetSensor(ref sensor);
			utility.GetForm().Show();
			utility.GetForm().Activate();
			return utility;
		}
	}
}
