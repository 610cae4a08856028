/*
 * GPSPoint holds a position, altitude, name, index and timestamp along with a validity flag.
 * GPSControler wraps a high-accuracy GeoCoordinateWatcher and copies each position that passes its
 * range checks into one shared GPSPoint, which it then reports to an optional PositionChanged
 * handler. Setting Active starts or stops the watcher, and starting it also runs an immediate
 * check of the current position.
 */
using System;

namespace SyreRa.EDGE.Extra
{
    public class GPSPoint
    
    {
        private double myLat;
        private double myLong;
        private double myAltitude;
        private string myName;
        private DateTime myTimeStamp;
        private int myIndex;
        /// <summary>
        /// Starts false, so a new point reports invalid until IsValid is set to true.
        /// </summary>
        private bool isValid;

        public GPSPoint()
        {
            Lat = 0;
            Long = 0;
            Index = 0;
            Altitude = 0;
            LocationName = "";
            Stamp = DateTime.Now;
        }

        public GPSPoint(int anIndex, double aLat, double aLong, double anAltitude, string aName, DateTime aStamp)
        {
            Lat = aLat;
            Long = aLong;
            LocationName = aName;
            Altitude = anAltitude;
            Index = anIndex;
            myTimeStamp = aStamp;
        }

        /// <summary>
        /// Copies only position values; this point keeps its own name, index and timestamp.
        /// </summary>
        public void assignCoords(GPSPoint p)
        {
            Lat = p.Lat;
            Long = p.Long;
            Altitude = p.Altitude;
        }

        #region attributes property
        /// <summary>
        /// Each setter here stores the value only when it differs, which ends in the same state as
        /// a plain assignment.
        /// </summary>
        public double Lat
        {
            set
            {
                if (value != myLat)
                {
                    myLat = value;
                }
            }
            get { return myLat; }
        }

        public double Long
        {
            set
            {
                if (value != myLong)
                {
                    myLong = value;
                }
            }
            get { return myLong; }
        }

        public double Altitude
        {
            set
            {
                if (value != myAltitude)
                {
                    myAltitude = value;
                }
            }
            get { return myAltitude; }
        }

        public int Index
        {
            set
            {
                if (value != myIndex)
                {
                    myIndex = value;
                }
            }
            get { return myIndex; }
        }

        public DateTime Stamp
        {
            set
            {
                if (value != myTimeStamp)
                {
                    myTimeStamp = value;
                }
            }
            get { return myTimeStamp; }
        }

        public string LocationName
        {
            set
            {
                if (value != myName)
                {
                    myName = value;
                }
            }
            get { return myName; }
        }

        public bool IsValid
        {
            set { isValid = value; }
            get
            {
                DateTime nullTime = new DateTime();
                // The &= writes the combined result back to the field, so reading IsValid can
                // change it, and once false it stays false until set again.
                isValid &= nullTime.CompareTo(myTimeStamp.AddSeconds(4)) < 0;
                return isValid;
            }
        }
        #endregion

        /// <summary>
        /// Plain Euclidean distance in degree units over latitude and longitude, ignoring altitude;
        /// from (0,0) to (3,4) it gives 5.
        /// </summary>
        public double DistanceTo(GPSPoint aPoint)
        {
            return Math.Sqrt(Math.Pow(this.Lat - aPoint.Lat, 2) + Math.Pow(this.Long - aPoint.Long, 2));
        }        
    }

    #region GPSControler
    public class GPSControler
    {
        private GPSPoint myCurrentLocation;
        private System.Device.Location.GeoCoordinateWatcher locationWatcher;
        private bool active;
        private EventHandler positionChanged;

        public GPSControler()
        {
            // This one object is updated in place on each valid fix and is returned by
            // currentLocation.
            myCurrentLocation = new GPSPoint(0, 0,  0, 0, "Current Location", DateTime.Now);
            locationWatcher = new System.Device.Location.GeoCoordinateWatcher(System.Device.Location.GeoPositionAccuracy.High);
            // One handler serves both events because it takes EventArgs, the base of both argument
            // types.
            locationWatcher.PositionChanged += new EventHandler<System.Device.Location.GeoPositionChangedEventArgs<System.Device.Location.GeoCoordinate>>(myPosChanged);
            locationWatcher.StatusChanged += new EventHandler<System.Device.Location.GeoPositionStatusChangedEventArgs>(myPosChanged);            
        }

        private void myPosChanged(object sender, EventArgs args)
        {

            if (!Active)
            {
                myCurrentLocation.IsValid = false;
                return;
            }

            // Reads the watcher's current Position rather than the event arguments, so the call
            // with null arguments from the Active setter works too.
            System.Device.Location.GeoPosition<System.Device.Location.GeoCoordinate>  coordinate = locationWatcher.Position;
            // Rejects a fix with NaN altitude, latitude or longitude, latitude outside -90 to 90,
            // longitude outside -180 to 180, or exactly (0,0).
            myCurrentLocation.IsValid =  
                !(Double.IsNaN(coordinate.Location.Altitude) || 
                Double.IsNaN(coordinate.Location.Longitude) || 
                Double.IsNaN(coordinate.Location.Latitude) ||
                coordinate.Location.Latitude < -90 ||
                coordinate.Location.Latitude > 90 ||
                coordinate.Location.Longitude < -180 ||
                coordinate.Location.Longitude > 180 ||
                (coordinate.Location.Latitude == 0 && coordinate.Location.Longitude == 0));
            if (myCurrentLocation.IsValid)
            {
                myCurrentLocation.Altitude = coordinate.Location.Altitude;
                myCurrentLocation.Lat = coordinate.Location.Latitude;
                myCurrentLocation.Long = coordinate.Location.Longitude;
                myCurrentLocation.Stamp = coordinate.Timestamp.DateTime;

                if (this.PositionChanged != null)
                {
                    // Forwards the original sender and arguments, both null when the call comes
                    // from the Active setter.
                    positionChanged(sender, args);
                }
            }
        }

        #region attribute
        public bool validLocation
        {
            get { return myCurrentLocation.IsValid; }
        }

        public GPSPoint currentLocation
        {
            set { myCurrentLocation = value; }
            get { return myCurrentLocation; }
        }

        public bool Active
        {
            set {
                active = value;
                if (active)
                {
                    locationWatcher.Start();
                    // Runs the check at once so currentLocation reflects the watcher as soon as it
                    // starts.
                    this.myPosChanged(null,null);
                }
                else
                {
                    // Stopping leaves the last stored location and its validity unchanged.
                    locationWatcher.Stop();
                }
            }
            get { return active; }
        }

        public EventHandler PositionChanged
        {
            set {

                // Setting null detaches myPosChanged from the watcher. The removal works because
                // delegates for the same method and target compare equal. Subscription happens
                // only in the constructor, so after this the watcher events no longer reach
                // myPosChanged.
                if (value != positionChanged)
                {
                    positionChanged = value;
                    if (positionChanged == null)
                    {
                        locationWatcher.PositionChanged -= new EventHandler<System.Device.Location.GeoPositionChangedEventArgs<System.Device.Location.GeoCoordinate>>(myPosChanged);
                        locationWatcher.StatusChanged -= new EventHandler<System.Device.Location.GeoPositionStatusChangedEventArgs>(myPosChanged);
                    }
                }

            }
            get
            {
                return positionChanged;
            }
        }
        #endregion
    }
    #endregion
}
