namespace FDCS_CLIENT
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.IO.Ports;
    using System.Linq;
    using System.Text;
    using System.Threading;
    using System.Windows.Forms;

    /// <summary>
    /// Runs the data port of a YSI meter (a real serial port, or SerialPortDemo for a demo port),
    /// turns each data line into values with their parameter ids, shows the newest reading and
    /// raises SensorDataEvent for it.
    /// </summary>
    public class YSIInterface : UserControl
    {
        public delegate void SensorDataEventHandler(object sender, string[] data, string[] dataParameters);

        public static event SensorDataEventHandler SensorDataEvent;

        public const string PORT_DEMO_PREFIX = "DEMO";
        private const string INIT_STRING = "run\r";

        /// <summary>
        /// The meter's parameters in the order it reports them on a data line.
        /// </summary>
        private static readonly string[,] PARAMETERS =
        {
            { "1", "Temp C" },
            { "4", "SpCond mS/cm" },
            { "18", "pH" },
            { "22", "DO mg/L" },
            { "24", "ORP mV" },
            { "37", "Turbidity NTU" }
        };

        private static string lastPortName;

        private string portName;
        private SerialPort serialPort;
        private SerialPortDemo demoPort;
        private DataManagement.DataPortMode mode = DataManagement.DataPortMode.Ignore;
        private StringBuilder line = new StringBuilder();
        private Label labelReading;

        public YSIInterface()
        {
            this.labelReading = new Label();
            this.labelReading.AutoSize = true;
            this.labelReading.BackColor = Color.Transparent;
            this.labelReading.Font = new Font("Microsoft Sans Serif", 18F);
            this.labelReading.Location = new Point(20, 20);
            this.Controls.Add(this.labelReading);
        }

        public bool UseDemoPort
        {
            get;
            set;
        }

        /// <summary>
        /// The simulated meter, then one demo port per attached port, which relays that port's
        /// readings through SerialPortDemo.
        /// </summary>
        public static IEnumerable<string> GetDemoPorts()
        {
            yield return PORT_DEMO_PREFIX;
            foreach (string name in SerialPort.GetPortNames())
            {
                yield return GetDemoPort(name);
            }
        }

        public static string GetDemoPort(string realPortName)
        {
            return PORT_DEMO_PREFIX + " " + realPortName;
        }

        /// <summary>
        /// The port used last, or else the first attached port.
        /// </summary>
        public string GetDefaultPort()
        {
            return lastPortName ?? SerialPort.GetPortNames().FirstOrDefault();
        }

        public void SetDataPort(string portName)
        {
            this.portName = portName;
            lastPortName = portName;
        }

        /// <summary>
        /// Opens the data port and waits for the meter to identify itself; the reply switches it to
        /// run mode, after which every data line is a reading.
        /// </summary>
        public void Start()
        {
            this.CloseDataPort();
            this.line.Length = 0;
            this.mode = DataManagement.DataPortMode.Identify;

            if (this.UseDemoPort)
            {
                SerialPortDemo port = new SerialPortDemo();
                port.YSIInterface = this;
                port.PortName = this.portName;
                port.DataReceived += this.DemoPort_DataReceived;
                this.demoPort = port;
                port.Open();
            }
            else
            {
                SerialPort port = new SerialPort(this.portName);
                port.DtrEnable = true;
                port.RtsEnable = true;
                port.Open();
                this.serialPort = port;
                // SerialPort.DataReceived is not raised under Mono, so the port is polled.
                Thread reader = new Thread(() => this.ReadSerialPort(port));
                reader.IsBackground = true;
                reader.Start();
            }
        }

        public void CloseDataPort()
        {
            this.mode = DataManagement.DataPortMode.Ignore;
            if (this.demoPort != null)
            {
                this.demoPort.Close();
                this.demoPort = null;
            }
            if (this.serialPort != null)
            {
                this.serialPort.Close();
                this.serialPort = null;
            }
        }

        public bool IsDataPortOpen()
        {
            if (this.demoPort != null)
            {
                return this.demoPort.IsOpen();
            }
            return this.serialPort != null && this.serialPort.IsOpen;
        }

        /// <summary>
        /// Sends the init string that puts the meter in run mode, where it reports readings.
        /// </summary>
        public void ForceRunMode()
        {
            if (!this.IsDataPortOpen())
            {
                return;
            }

            if (this.demoPort != null)
            {
                this.demoPort.Write(INIT_STRING);
            }
            else
            {
                this.serialPort.Write(INIT_STRING);
            }
            this.mode = DataManagement.DataPortMode.MeasurementRead;
        }

        public string GetDataParameterId(string label)
        {
            for (int i = 0; i < PARAMETERS.GetLength(0); i++)
            {
                if (PARAMETERS[i, 1] == label)
                {
                    return PARAMETERS[i, 0];
                }
            }
            return null;
        }

        /// <summary>
        /// An unknown id is returned as it is.
        /// </summary>
        public string GetDataParameterLabel(string id)
        {
            for (int i = 0; i < PARAMETERS.GetLength(0); i++)
            {
                if (PARAMETERS[i, 0] == id)
                {
                    return PARAMETERS[i, 1];
                }
            }
            return id;
        }

        /// <summary>
        /// Shows the reading and raises SensorDataEvent on the thread that owns the control.
        /// </summary>
        public void RaiseSensorDataEvent(object sender, string[] data, string[] ids)
        {
            if (this.InvokeRequired)
            {
                if (!this.IsDisposed)
                {
                    this.BeginInvoke(new SensorDataEventHandler(this.RaiseSensorDataEvent), sender, data, ids);
                }
                return;
            }

            this.labelReading.Text = string.Join(Environment.NewLine,
                data.Select((value, i) => (i < ids.Length ? this.GetDataParameterLabel(ids[i]) : string.Empty) + "   " + value));

            SensorDataEventHandler handler = SensorDataEvent;
            if (handler != null)
            {
                handler(sender, data, ids);
            }
        }

        private void DemoPort_DataReceived(object sender, SerialDataReceivedEventArgs e)
        {
            SerialPortDemo port = sender as SerialPortDemo;
            if (port == null || port != this.demoPort)
            {
                return;
            }

            while (port.BytesToRead() > 0)
            {
                this.ReadChar((char)port.ReadByte());
            }
        }

        private void ReadSerialPort(SerialPort port)
        {
            try
            {
                while (port == this.serialPort && port.IsOpen)
                {
                    if (port.BytesToRead > 0)
                    {
                        foreach (char c in port.ReadExisting())
                        {
                            this.ReadChar(c);
                        }
                    }
                    else
                    {
                        Thread.Sleep(50);
                    }
                }
            }
            catch (Exception)
            {
                // The port was closed while it was read.
            }
        }

        private void ReadChar(char c)
        {
            if (c != '\r' && c != '\n')
            {
                this.line.Append(c);
                return;
            }
            if (this.line.Length == 0)
            {
                return;
            }

            string text = this.line.ToString().Trim();
            this.line.Length = 0;
            this.ReadLine(text);
        }

        /// <summary>
        /// "#" is the meter's prompt. In Identify mode the first numeric line is the meter's mode
        /// and serial number; in run mode each line holds the readings, separated by spaces, in the
        /// order of PARAMETERS.
        /// </summary>
        private void ReadLine(string text)
        {
            if (text == "#" || this.mode == DataManagement.DataPortMode.Ignore)
            {
                return;
            }

            string[] values = text.Split(new char[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
            double number;
            if (values.Any(v => !double.TryParse(v, out number)))
            {
                return;
            }

            if (this.mode == DataManagement.DataPortMode.Identify)
            {
                this.ForceRunMode();
            }
            else if (this.mode == DataManagement.DataPortMode.MeasurementRead)
            {
                string[] ids = Enumerable.Range(0, Math.Min(values.Length, PARAMETERS.GetLength(0)))
                    .Select(i => PARAMETERS[i, 0]).ToArray();
                this.RaiseSensorDataEvent(this, values, ids);
            }
        }
    }
}
