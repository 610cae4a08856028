// Stand-in for the host's sensor manager (SyreRa.EDGE.SensorManager): the user's favourite sensor actions, and running
// one into a tab that takes sensor readings.
using System.Collections.Generic;

namespace SyreRa.EDGE
{
	public partial class SensorActionsFavorite
	{
		public Sensor Sensor { get; set; }
	}

	public partial class SensorManager
	{
		public delegate void FavoriteSensorListChangedEventHandler(object sender);

		public event FavoriteSensorListChangedEventHandler FavoriteSensorListChanged;

		private readonly List<SensorActionsFavorite> _favorites = new List<SensorActionsFavorite>();

		public List<SensorActionsFavorite> GetFavoriteSensorActions()
		{
			return _favorites;
		}

		/// <summary>Takes a reading of the favourite's sensor and hands it to the receiver when it is ready for one.</summary>
		public void PerformSensorAction(ref SensorActionsFavorite favorite, ref IReceiverSensorData receiver)
		{
			string notReadyReason = null;
			if (favorite?.Sensor == null || !receiver.IsValidToReceiveSensorData(ref notReadyReason))
				return;
			Sensor sensor = favorite.Sensor;
			SensorDataEntry entry = new SensorDataEntry(ref sensor);
			receiver.ReceiveSensorDataEntry(ref entry);
		}
	}
}
