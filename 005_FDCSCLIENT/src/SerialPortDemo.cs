/*
 * Stands in for a serial connection to the instrument by queuing character codes in an in-memory
 * list, which callers drain with BytesToRead and ReadByte after DataReceived fires. Open looks for
 * an existing port whose YSIInterface demo mapping equals PortName. If one matches, lines from
 * that real port are parsed as numbers and forwarded at most once every SENSOR_SECONDS. Otherwise
 * a background thread sends a startup handshake and then alternating fixed readings every two
 * seconds. PortName and YSIInterface must be set before Open, because both are used there and by
 * the thread.
 */
using System.Collections.Generic;
using System;
using System.Linq;
using System.IO.Ports;
using System.Text;
using System.Windows.Forms;
using System.Threading;
using System.Globalization;

/**
 * 
 * Simulates the behaviour of System.IO.Ports.SerialPort
 * http://msdn.microsoft.com/en-us/library/system.io.ports.serialport(v=vs.110).aspx
 * 
*/
namespace FDCS_CLIENT
{
    public class SerialPortDemo
    {
        /// <summary>
        /// Queued character codes that ReadByte returns in order; each new message clears it first,
        /// so only the latest message is left to read.
        /// </summary>
        private List<int> data = new List<int>();
        private bool isOpen = false;
        private Thread dataThread = null;
        /// <summary>
        /// Collects characters of the current incoming line across DataReceived calls until a CR or
        /// LF ends it.
        /// </summary>
        private StringBuilder sb = new StringBuilder();
        /// <summary>
        /// The decimal separator the sensor sends, swapped for the culture's separator before
        /// parsing.
        /// </summary>
        private static string SENSOR_DECIMAL = ".";
        private static int SENSOR_SECONDS = 4;
        private SerialPort serialPort;
        private double valueLive = 0;
        private bool valueLiveOK;
        private bool useActualPort;
        /// <summary>
        /// Earliest time, in DateTime ticks, at which the next parsed real-port value may be
        /// forwarded.
        /// </summary>
        private long ticksSendNextValue = 0;

        public SerialPortDemo()
        {
            this.serialPort = new SerialPort();
            // Mono does not implement DiscardNull and throws.
            try { this.serialPort.DiscardNull = true; } catch (NotImplementedException) { }
            this.serialPort.DtrEnable = true;
            this.serialPort.RtsEnable = true;
            // The handler does nothing unless Open selected a real port.
            this.serialPort.DataReceived += new SerialDataReceivedEventHandler(serialPort_DataReceived);
        }

        public YSIInterface YSIInterface
        {
            get;
            set;
        }

        public String PortName
        {
            get;
            set;
        }

        public int BytesToRead()
        {
            return data.Count;
        }

        public void Close()
        {
            isOpen = false;
            // The thread is not stopped here; its loop ends when it next sees isOpen false.
            dataThread = null;
            if (useActualPort)
            {
                serialPort.Close();
            }
        }

        public bool IsOpen()
        {
            return isOpen;
        }

        public void Open()
        {
            useActualPort = false;
            List<string> portNames = System.IO.Ports.SerialPort.GetPortNames().ToList();
            foreach (string portName in portNames)
            {
                // The first port whose mapped name equals PortName wins; with no match the class
                // runs fully simulated.
                if (PortName == YSIInterface.GetDemoPort(portName))
                {
                    serialPort.PortName = portName;
                    useActualPort = true;
                    break;
                }
            }

            if (useActualPort)
            {
                // The first forwarded real reading comes at least five seconds after opening.
                ticksSendNextValue = DateTime.Now.AddSeconds(5).Ticks;
                serialPort.Open();
            }

            isOpen = true;
            dataThread = new Thread(DataThread);
            dataThread.Start();
        }

        public int ReadByte()
        {
            // An empty queue yields 0 instead of blocking or throwing.
            if (data.Count == 0)
            {
                return 0;
            }

            int value = data[0];
            data.RemoveAt(0);
            return value;
        }

        public delegate void DataReceivedEvent(object sender, SerialDataReceivedEventArgs e);

        public event DataReceivedEvent DataReceived;
        /**
         * Received by PC from YSI to YSI-Simulator
         */
        public void Write(string data)
        {
        }

        /**
         * Received by PC from YSI to YSI-Simulator
         */
        public void Write(byte[] data, int offset, int count)
        {
        }

        private void serialPort_DataReceived(object sender, SerialDataReceivedEventArgs e)
        {
            if (!isOpen || !useActualPort)
            {
                return;
            }

            String s = serialPort.ReadExisting();
            // With more than one LF in a chunk, only the last non-empty segment is kept. For
            // example, "1.5\n2.5\n" becomes "2.5", which has no line end, so it completes on the
            // next CR or LF.
            if (s.Count(x => x == '\n') > 1)
            {
                s = s.Split("\n".ToCharArray(), StringSplitOptions.RemoveEmptyEntries).Last();
            }

            foreach (char c in s.ToCharArray())
            {
                if (c == '\n' || c == '\r')
                {
                    if (sb.Length > 0)
                    {
                        // Under a culture using ',', "12.34" becomes "12,34" so that TryParse with
                        // the current culture reads it.
                        String decimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator;
                        if (decimalSeparator != SENSOR_DECIMAL)
                        {
                            sb = sb.Replace(SENSOR_DECIMAL, decimalSeparator);
                        }

                        valueLiveOK = double.TryParse(sb.ToString(), out valueLive);

                        if (valueLiveOK)
                        {
                            // Values parsed before the window opens are dropped; after a send, the
                            // next window opens SENSOR_SECONDS later.
                            if (DateTime.Now.Ticks >= ticksSendNextValue)
                            {
                                ticksSendNextValue = DateTime.Now.AddSeconds(SENSOR_SECONDS).Ticks;
                                data.Clear();
                                AddValueToData(valueLive, true);
                            }
                        }

                        // The line buffer is reset whether or not parsing succeeded.
                        sb.Length = 0;
                    }
                }
                else
                {
                    sb.Append(c);
                }
            }
        }

        /**
         * Send integer value from YSI to PC and release serial buffer
         */
        private void AddValueToData(int value, bool isLast)
        {
            AddValueToData(value.ToString(), isLast);
        }

        /**
         * Send double value from YSI to PC and release serial buffer
         */
        private void AddValueToData(double value, bool isLast)
        {
            // "F" gives two decimals in the current culture, so 11.1 becomes "11.10" or "11,10".
            AddValueToData(value.ToString("F"), isLast);
        }

        /**
         * Send string value from YSI to PC and release serial buffer
         */
        private void AddValueToData(string value, bool isLast)
        {
            // push new integers to YSI serial buffer
            foreach (char c in value.ToCharArray())
            {
                // Each char is stored as its UTF-16 code, so ReadByte returns, for example, 35 for
                // '#'.
                data.Add(c);
            }

            if (isLast)
            {
                // add termination
                data.Add(13);
                data.Add(10);

                // send back control to PC and trigger event
                DataReceived(this, null);
            }
            else
            {
                // add space char
                data.Add(32);
            }
        }

        /// <summary>
        /// Sends a "#" prompt after 2.5 seconds, then mode 1 half a second later. In simulated
        /// mode, mode 1 is followed on the same line by "18 37", so the line reads "1 18 37". After
        /// ForceRunMode, real-port mode returns and leaves further data to the port handler.
        /// </summary>
        private void DataThread()
        {
            Thread.Sleep(2500);

            // send initial prompt
            AddValueToData("#", true);

            Thread.Sleep(500);

            if (useActualPort)
            {
                // send instrument mode 1 = run
                data.Clear();
                AddValueToData(1, true);
            }
            else
            {
                // send instrument mode 1 = run
                data.Clear();
                AddValueToData(1, false);

                // send serial number
                AddValueToData(18, false);
                AddValueToData(37, true);
            }
       
            Thread.Sleep(500);

            // send init string
            this.YSIInterface.ForceRunMode();

            if (useActualPort)
            {
                return;
            }

            // send unlimited data
            bool toggle = false;
            // Alternates the lines "11.10 22.20 33.30" and "1 2 3", each ended by CR LF. Because
            // the sleep comes before the send, a Close during the sleep still lets one more
            // message through.
            while (isOpen)
            {
                Thread.Sleep(2000);

                toggle = !toggle;
                if (toggle)
                {
                    data.Clear();
                    AddValueToData(11.1, false);
                    AddValueToData(22.2, false);
                    AddValueToData(33.3, true);
                }
                else
                {
                    data.Clear();
                    AddValueToData(1, false);
                    AddValueToData(2, false);
                    AddValueToData(3, true);
                }
            }
        }
    }
}
