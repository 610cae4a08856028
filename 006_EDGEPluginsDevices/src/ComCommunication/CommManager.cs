using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Text.RegularExpressions;
using System.Linq;
using System.IO.Ports;
using System.IO;
using SyreRa.EDGE;
using SyreRa.EDGE.Forms;
using SyreRa.Common;
using SyreRa.EDP;
using System.Windows.Forms;

namespace EDGE.Plugins.Devices.ComCommunication
{
    /// <summary>
    /// Manages the communication coming in from the serial port.
    /// </summary>
    public class CommManager
    {
        #region Member Variables

        /// <summary>
        /// Represents a globally known CommManager object.
        /// </summary>
        private static CommManager _commManager;

        public static CommManager CommManagerInstance
        {
            get
            {
                if (_commManager == null)
                {
                    _commManager = new CommManager();
                    _commManager.UpdateTabs = true;
                    _commManager.Load();
                }
                return _commManager;
            }
        }

        /// <summary>
        /// Setting name constants.
        /// </summary>
        private readonly string SAVEBAUDRATE = "BAUDRATE";
        private readonly string SAVEPARITY = "PARITY";
        private readonly string SAVESTOPBITS = "STOPBITS";
        private readonly string SAVEPORTNAME = "PORTNAME";
        private readonly string SAVEDATABITS = "DATABITS";
        private readonly string SAVEBARCODESEPARATOR = "BARCODESEPARATOR";
        private readonly string SAVEBARCODEREADOPTION = "BARCODEREADOPTION";
        private readonly string SAVEMAPPEDCOLUMNS = "MAPPEDCOLUMNS";

        /// <summary>
        /// List of data mappings
        /// </summary>
        private DataMappingCollection _dataMappingList = new DataMappingCollection();

        #endregion // Member variables

        #region Constructors

        /// <summary>
        /// Hide default constructor
        /// </summary>
        private CommManager()
        {
            SerialPort = new SerialPort();
            SerialPort.DataReceived += new SerialDataReceivedEventHandler(SerialPortDataReceived);
            Load();
        }

        #endregion //Constructors


        #region Properties

        /// <summary>
        /// The serial port.
        /// </summary>
        private System.IO.Ports.SerialPort SerialPort { get; set; }

        /// <summary>
        /// Gets or sets the baud rate for the serial port.
        /// Baud rate is a measurement for the number of transmissions that can occur in time.
        /// </summary>
        public int BaudRate
        {
            get { return SerialPort.BaudRate; }
            set { SerialPort.BaudRate = value; }
        }

        /// <summary>
        /// Gets or sets the parity.
        /// Parity specifies how a character is to be transmited or recieved.
        /// </summary>
        public string Parity
        {
            get { return SerialPort.Parity.ToString(); }
            set { SerialPort.Parity = (System.IO.Ports.Parity)System.Enum.Parse(typeof(System.IO.Ports.Parity), value); }
        }

        /// <summary>
        /// Gets or sets the stop bits for serial port.
        /// Stop bits specify how the bits signify the end of a character.
        /// </summary>
        public string StopBits
        {
            get { return SerialPort.StopBits.ToString(); }
            set { SerialPort.StopBits = (System.IO.Ports.StopBits)System.Enum.Parse(typeof(System.IO.Ports.StopBits), value); }
        }

        /// <summary>
        /// Gets or sets the port name.
        /// Port name specifies the serial port to be accessed.
        /// </summary>
        public string PortName
        {
            get { return SerialPort.PortName; }
            set { SerialPort.PortName = value; }
        }

        /// <summary>
        /// Gets or sets the data bits for serial port.
        /// Data bits specify how many bits make up a character.
        /// </summary>
        public int DataBits
        {
            get { return SerialPort.DataBits; }
            set { SerialPort.DataBits = value; }
        }

        /// <summary>
        /// Gets or sets the barcode character on what sperates the scanned values.
        /// </summary>
        public string Seperator { get; set; }

        /// <summary>
        /// Gets whether or not connected.
        /// </summary>
        public bool Connected
        {
            get { return SerialPort.IsOpen; }
        }

        /// <summary>
        /// Gets the error message  that occurred during open port.
        /// </summary>
        public string ErrorMessage { get; private set; }

        /// <summary>
        /// Gets or sets the reading type when the barcode is read.
        /// Can be single, multi, or mapping.
        /// </summary>
        public ScannedReadingType ReadingTypeValue { get; set; }

        /// <summary>
        /// Gets or sets the data mapping options for scanned values
        /// </summary>
        public DataMappingCollection DataMappingList
        {
            get { return _dataMappingList; }
            set { _dataMappingList = value; }
        }

        /// <summary>
        /// Gets or sets whether or not to update the current tab.
        /// True to update, False otherwise.
        /// </summary>
        public bool UpdateTabs { get; set; }

        #endregion //Properties


        #region Events

        /// <summary>
        /// Event for when data is recieved on the serial port.
        /// </summary>
        public event EventHandler<CommEventArgs> DataRecieved;

        #endregion //Events


        #region Methods

        /// <summary>
        /// Reads data when incomming on the serial port.
        /// Sets the scanned value information based on the reading type.
        /// See ScannedReadingType.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SerialPortDataReceived(object sender, SerialDataReceivedEventArgs e)
        {
            ComCommunicationValues.Pause();
            string scan = SerialPort.ReadExisting().TrimEnd('\r', '\n');
            if (ReadingTypeValue.Equals(ScannedReadingType.multiMapping))
            {
                Mapping(scan);
                return;
            }
            else if (ReadingTypeValue.Equals(ScannedReadingType.multiDialog))
            {
                OptionDialog dialog = new OptionDialog(scan.Split(new string[] { Seperator }, StringSplitOptions.None));
                if (DialogResult.OK.Equals(dialog.ShowDialog()))
                {
                    scan = dialog.OptionValue;
                }
                else
                {
                    return;
                }
            }

            if (UpdateTabs)
            {
                ComCommunicationValues.DisplayData(Main.GetInstance().GetSelectedITabForm(), scan);
                ComCommunicationValues.DisplayData(Main.GetInstance().GetLocationChooser(), scan);
            }

            if (DataRecieved != null)
            {
                DataRecieved(this, new CommEventArgs(scan));
            }
        }

        private void Mapping(string scannedValue)
        {
            string[] scans = scannedValue.Split(new string[] { Seperator }, StringSplitOptions.None);
            if (DataRecieved != null)
            {
                StringBuilder sb = new StringBuilder();
                sb.AppendLine("Scanned value:" + scannedValue);
                foreach (DataMapping map in DataMappingList)
                {
                    string scannedData = string.Empty;
                    if (map.Position > 0 && map.Position <= scans.Count())
                    {
                        scannedData = scans[map.Position - 1];
                    }
                    else
                    {
                        scannedData = "Unable to read position";
                    }

                    sb.AppendLine("Table Name:" + map.TableName + "; Column Name:" + map.ColumnName + "; Position:" + map.Position + "; Value:" + scannedData);
                }
                scannedValue = sb.ToString();
                DataRecieved(this, new CommEventArgs(scannedValue));
            }

            if (UpdateTabs)
            {
                Format format = Main.GetInstance().GetFormat();

                //Set the location, 'location' in EDGE is treated as file/test in mapping.
                DataMapping locationMap = DataMappingList.FirstOrDefault(x => format != null && x.ColumnName.Equals(format.LocationColKey));

                if (locationMap.ColumnName != null && locationMap.Position > 0 && locationMap.Position <= scans.Count())
                {
                    if (Main.GetInstance().GetLocationChooser() is ucLocationChooserList)
                    {
                        (Main.GetInstance().GetLocationChooser() as ucLocationChooserList).SelectLocation(scans[locationMap.Position - 1]);
                    }
                }
                List<DataRow> locationData = Main.GetInstance().GetLocationChooser().GetSelectedLocations();
                if (format != null && locationData.Count > 0)
                {
                    StringBuilder locationFilter = new StringBuilder();
                    foreach (DataRow drLocation in locationData)
                    {
                        if (locationFilter.Length > 0)
                            locationFilter.Append(" OR ");
                        locationFilter.Append(Main.GetInstance().GetFormat().LocationColKey + " = '" + drLocation[Main.GetInstance().GetFormat().LocationColKey].ToString().Replace("'", "''") + "'");
                    }

                    foreach (DataMapping map in DataMappingList)
                    {
                        if (!map.Filter && map.Position > 0 && map.Position <= scans.Count())
                        {
                            EddTable tableInfo = format.Edd.GetTable(map.TableName);
                            if (tableInfo != null && tableInfo.Columns.Contains(Main.GetInstance().GetFormat().LocationColKey) && tableInfo.Columns.Contains(map.ColumnName))
                            {
                                StringBuilder mapFilter = new StringBuilder();
                                bool filtersInScan = true;
                                foreach (DataMapping filter in DataMappingList.Where(x => x.Filter && x.TableName == map.TableName))
                                {
                                    if (filter.Position > 0 && filter.Position <= scans.Count())
                                    {
                                        mapFilter.Append(" and " + filter.ColumnName + " = '" + scans[filter.Position - 1].Replace("'", "''") + "'");
                                    }
                                    else
                                    {
                                        filtersInScan = false;
                                    }
                                }

                                if (filtersInScan)
                                {
                                    foreach (DataRow row in tableInfo.Select("(" + locationFilter.ToString() + ")" + mapFilter.ToString()))
                                    {
                                        row[map.ColumnName] = scans[map.Position - 1];
                                    }
                                    Main.GetInstance().GetIntelligentBar().AddLine("" + ComCommunicationValues.DisplayName + ": Data (" + scans[map.Position - 1] + ") added to [" + map.TableName + "][" + map.ColumnName + "]");
                                }
                                else
                                {
                                    Main.GetInstance().GetIntelligentBar().AddLine("" + ComCommunicationValues.DisplayName + ": Item position not in scanned value [" + map.TableName + "][" + map.ColumnName + "]");
                                }
                            }
                            else
                            {
                                Main.GetInstance().GetIntelligentBar().AddLine("" + ComCommunicationValues.DisplayName + ": Unable to find [" + map.TableName + "][" + map.ColumnName + "] in current format");
                            }
                        }
                        else if (!map.Filter)
                        {
                            Main.GetInstance().GetIntelligentBar().AddLine("" + ComCommunicationValues.DisplayName + ": Item position not in scanned value [" + map.TableName + "][" + map.ColumnName + "]");
                        }
                    }
                }
                else
                {
                    Main.GetInstance().GetIntelligentBar().AddLine("" + ComCommunicationValues.DisplayName + ": No location selected");
                }
            }
        }

        /// <summary>
        /// Loads the stored baud rate, bits, stop bits, port name and barcode separator from settings.
        /// </summary>
        private void Load()
        {
            CurrentUser currentUser = CurrentUser.GetCurrentUser(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "settings.xml"));
            if (currentUser != null)
            {
                BaudRate = int.Parse(currentUser.GetValue(ComCommunicationValues.SaveName + "_" + SAVEBAUDRATE, BaudRate.ToString()));
                Parity = currentUser.GetValue(ComCommunicationValues.SaveName + "_" + SAVEPARITY, Parity);
                StopBits = currentUser.GetValue(ComCommunicationValues.SaveName + "_" + SAVESTOPBITS, StopBits);
                PortName = currentUser.GetValue(ComCommunicationValues.SaveName + "_" + SAVEPORTNAME, PortName);
                DataBits = int.Parse(currentUser.GetValue(ComCommunicationValues.SaveName + "_" + SAVEDATABITS, DataBits.ToString()));
                Seperator = currentUser.GetValue(ComCommunicationValues.SaveName + "_" + SAVEBARCODESEPARATOR, Seperator);
                ReadingTypeValue = (ScannedReadingType)System.Enum.Parse(typeof(ScannedReadingType), currentUser.GetValue(ComCommunicationValues.SaveName + "_" + SAVEBARCODEREADOPTION, System.Enum.GetName(typeof(ScannedReadingType), ScannedReadingType.single)));
                DataMappingCollection.Parse(currentUser.GetValue(ComCommunicationValues.SaveName + "_" + SAVEMAPPEDCOLUMNS, string.Empty), out _dataMappingList);
            }
        }

        /// <summary>
        /// Opens the port if not open.
        /// </summary>
        /// <returns>True if open, false other wise.</returns>
        public bool OpenPort()
        {
            ErrorMessage = string.Empty;

            if (!SerialPort.IsOpen)
            {
                try
                {
                    SerialPort.Open();
                    //Mono never raises DataReceived: poll the port instead.
                    if (Type.GetType("Mono.Runtime") != null)
                        new System.Threading.Thread(PollPort) { IsBackground = true }.Start();
                }
                catch (Exception e)
                {
                    ErrorMessage = e.ToString();
                }
            }

            return SerialPort.IsOpen;
        }

        private void PollPort()
        {
            try
            {
                while (SerialPort.IsOpen)
                {
                    if (SerialPort.BytesToRead > 0)
                        SerialPortDataReceived(SerialPort, null);
                    else
                        System.Threading.Thread.Sleep(50);
                }
            }
            catch (Exception e) when (e is InvalidOperationException || e is IOException)
            {
                //port closed
            }
        }

        /// <summary>
        /// Closes the port if open.
        /// </summary>
        public void ClosePort()
        {
            if (SerialPort.IsOpen)
            {
                SerialPort.Close();
            }
        }

        /// <summary>
        /// Gets an array of serial port names in current computer.
        /// </summary>
        /// <returns>An array of serial port names.</returns>
        public string[] GetSerialPortNames()
        {
            string[] names = SerialPort.GetPortNames();
            string port = string.Empty;

            for (int i = 0; i < names.Length; i++)
            {
                //remove before number after (COM__)
                if (names[i].ToUpper().StartsWith("COM"))
                {
                    port = names[i].Substring(3);
                    port = Regex.Replace(port, @"\D", string.Empty); //remove non-digits
                    names[i] = "COM" + port; //rebuild string
                }
            }

            return names;
        }

        /// <summary>
        /// Gets an array of parity names.
        /// </summary>
        /// <returns>An array of parity names.</returns>
        public string[] GetParityNames()
        {
            return Enum.GetNames(typeof(System.IO.Ports.Parity));
        }

        /// <summary>
        /// Gets an array of stop bits names.
        /// </summary>
        /// <returns>An array of stop bits names.</returns>
        public string[] GetStopBitsNames()
        {
            return Enum.GetNames(typeof(System.IO.Ports.StopBits));
        }

        /// <summary>
        /// Saves the baud rate, bits, stop bits and port name to settings.
        /// </summary>
        public void Save()
        {
            CurrentUser currentUser = CurrentUser.GetCurrentUser(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "settings.xml"));
            if (currentUser != null)
            {
                currentUser.SetValue(ComCommunicationValues.SaveName + "_" + SAVEBAUDRATE, BaudRate.ToString());
                currentUser.SetValue(ComCommunicationValues.SaveName + "_" + SAVEPARITY, Parity);
                currentUser.SetValue(ComCommunicationValues.SaveName + "_" + SAVESTOPBITS, StopBits);
                currentUser.SetValue(ComCommunicationValues.SaveName + "_" + SAVEPORTNAME, PortName);
                currentUser.SetValue(ComCommunicationValues.SaveName + "_" + SAVEDATABITS, DataBits.ToString());
                currentUser.SetValue(ComCommunicationValues.SaveName + "_" + SAVEBARCODEREADOPTION, ReadingTypeValue.ToString());
                currentUser.SetValue(ComCommunicationValues.SaveName + "_" + SAVEBARCODESEPARATOR, Seperator);
                currentUser.SetValue(ComCommunicationValues.SaveName + "_" + SAVEMAPPEDCOLUMNS, DataMappingList.ToString());
            }
        }
        #endregion //Methods

        #region Types
        /// <summary>
        /// Collection of Data Mappings
        /// </summary>
        public class DataMappingCollection : List<DataMapping>
        {
            public override string ToString()
            {
                StringBuilder sb = new StringBuilder();
                foreach (DataMapping map in this)
                {
                    if (sb.Length > 0)
                        sb.Append(",");
                    sb.Append(map.TableName + "|" + map.ColumnName + "|" + map.Position + "|" + map.Filter.ToString());
                }
                return sb.ToString();
            }

            public static bool Parse(string stringValue, out DataMappingCollection dataMappingCollection)
            {
                bool result = true;
                dataMappingCollection = new DataMappingCollection();

                string[] maps = stringValue.Split(new[] { ',' });
                foreach (string map in maps)
                {
                    string[] parts = map.Split(new[] { '|' });
                    if (parts.Count() != 4)
                    {
                        result = false;
                        continue;
                    }

                    DataMapping dataMap = new DataMapping();
                    dataMap.TableName = parts[0];
                    dataMap.ColumnName = parts[1];

                    int position = 0;
                    if (!int.TryParse(parts[2], out position))
                    {
                        result = false;
                        continue;
                    }
                    dataMap.Position = position;

                    bool filter = false;
                    if (!bool.TryParse(parts[3], out filter))
                    {
                        result = false;
                        continue;
                    }
                    dataMap.Filter = filter;
                    dataMappingCollection.Add(dataMap);
                }

                return result;
            }

        }

        /// <summary>
        /// Event arguments related to when communication occurs.
        /// </summary>
        public class CommEventArgs : EventArgs
        {
            /// <summary>
            /// Gets or sets the scanned data.
            /// </summary>
            public string ScannedData { get; set; }

            /// <summary>
            /// An instance of CommEventArgs
            /// </summary>
            /// <param name="scannedData"></param>
            public CommEventArgs(string scannedData)
            {
                ScannedData = scannedData;
            }
        }

        /// <summary>
        /// Type of Data Mapping
        /// </summary>
        public struct DataMapping
        {
            /// <summary>
            /// The target table
            /// </summary>
            public string TableName;

            /// <summary>
            /// The target column
            /// </summary>
            public string ColumnName;

            /// <summary>
            /// The position in the scan of the target data
            /// </summary>
            public int Position;

            /// <summary>
            /// Flag for use as a filter
            /// </summary>
            public bool Filter;
        }

        /// <summary>
        /// What kind of option does scanned value want.
        /// 0 for single value.
        /// 1 for multiple values using a dialog.
        /// 2 for multiple values using column selections.
        /// </summary>
        public enum ScannedReadingType : int
        {
            /// <summary>
            /// Takes it as single value.
            /// </summary>
            single = 0,

            /// <summary>
            /// Takes it as multiple values using a dialog.
            /// </summary>
            multiDialog = 1,

            /// <summary>
            /// Takes it as multiple values using column selections.
            /// </summary>
            multiMapping = 2
        }
        #endregion // Types

    }
}
