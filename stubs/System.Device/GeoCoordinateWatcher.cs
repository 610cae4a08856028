// Stand-in for System.Device.Location (absent under Mono): a watcher with no location source. It
// starts and stops, but never gets a fix, so its position stays unknown (NaN coordinates).
using System;

namespace System.Device.Location
{
	public enum GeoPositionAccuracy
	{
		Default,
		High
	}

	public enum GeoPositionStatus
	{
		Ready,
		Initializing,
		NoData,
		Disabled
	}

	public partial class GeoCoordinate
	{
		public static readonly GeoCoordinate Unknown = new GeoCoordinate(double.NaN, double.NaN, double.NaN);

		/// <summary>
		/// Unlike System.Device.Location, which throws ArgumentOutOfRangeException for a latitude
		/// outside -90 to 90 or a longitude outside -180 to 180, this stub constructor takes any
		/// value.
		/// </summary>
		public GeoCoordinate(double latitude, double longitude, double altitude)
		{
			Latitude = latitude;
			Longitude = longitude;
			Altitude = altitude;
		}

		public double Latitude { get; private set; }
		public double Longitude { get; private set; }
		public double Altitude { get; private set; }
	}

	public partial class GeoPosition<T>
	{
		public GeoPosition(DateTimeOffset timestamp, T position)
		{
			Timestamp = timestamp;
			Location = position;
		}

		public T Location { get; private set; }
		public DateTimeOffset Timestamp { get; private set; }
	}

	public partial class GeoPositionChangedEventArgs<T> : EventArgs
	{
		public GeoPositionChangedEventArgs(GeoPosition<T> position)
		{
			Position = position;
		}

		public GeoPosition<T> Position { get; private set; }
	}

	public partial class GeoPositionStatusChangedEventArgs : EventArgs
	{
		public GeoPositionStatusChangedEventArgs(GeoPositionStatus status)
		{
			Status = status;
		}

		public GeoPositionStatus Status { get; private set; }
	}

	public partial class GeoCoordinateWatcher
	{
		private GeoPositionStatus _status = GeoPositionStatus.Disabled;

		public GeoCoordinateWatcher(GeoPositionAccuracy desiredAccuracy)
		{
			DesiredAccuracy = desiredAccuracy;
			Position = new GeoPosition<GeoCoordinate>(DateTimeOffset.MinValue, GeoCoordinate.Unknown);
		}

		public event EventHandler<GeoPositionChangedEventArgs<GeoCoordinate>> PositionChanged;
		public event EventHandler<GeoPositionStatusChangedEventArgs> StatusChanged;

		public GeoPositionAccuracy DesiredAccuracy { get; private set; }
		public GeoPosition<GeoCoordinate> Position { get; private set; }

		public GeoPositionStatus Status
		{
			get { return _status; }
		}

		/// <summary>
		/// With no location source the watcher reports NoData on start and Disabled on stop.
		/// </summary>
		public void Start()
		{
			SetStatus(GeoPositionStatus.NoData);
		}

		public void Stop()
		{
			SetStatus(GeoPositionStatus.Disabled);
		}

		private void SetStatus(GeoPositionStatus status)
		{
			if (status != _status)
			{
				_status = status;
				StatusChanged?.Invoke(this, new GeoPositionStatusChangedEventArgs(status));
			}
		}
	}
}
