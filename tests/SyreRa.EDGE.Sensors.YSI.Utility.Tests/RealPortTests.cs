/*
 * Plays a YSI meter over a pseudo-terminal so that YSIInterface runs against a real port. The test
 * opens the master side, points the interface at the slave path, and has a background thread
 * collect whatever the interface writes. It raises readings by writing meter text to the master.
 * Labelled values arrive through the static SensorDataEvent, so the test removes its handler once
 * readings are in.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using FDCS_CLIENT;
using NUnit.Framework;

namespace SyreRa.EDGE.Sensors.YSI.Utility.Tests
{
    // The non-demo path: YSIInterface reads a real serial port. The meter is played by this test on
    // the master side of a pseudo-terminal; test.sh preloads stubs/Devices/ptymodem.c, because
    // Mono's SerialPort.Open fails on a pty's modem-line ioctls.
    [TestFixture]
    public class RealPortTests
    {
        [DllImport("libc")] private static extern int posix_openpt(int flags);
        [DllImport("libc")] private static extern int grantpt(int fd);
        [DllImport("libc")] private static extern int unlockpt(int fd);
        [DllImport("libc")] private static extern IntPtr ptsname(int fd);
        [DllImport("libc")] private static extern IntPtr read(int fd, byte[] buffer, IntPtr count);
        [DllImport("libc")] private static extern IntPtr write(int fd, byte[] buffer, IntPtr count);
        [DllImport("libc")] private static extern int close(int fd);

        /// <summary>
        /// -1 means no pty was opened, so TearDown closes only a real descriptor.
        /// </summary>
        private int _master = -1;
        private YSIInterface _ysi;

        [TearDown]
        public void TearDown()
        {
            if (_ysi != null) _ysi.CloseDataPort();
            if (_master >= 0) close(_master);
        }

        private void Send(string text)
        {
            byte[] bytes = Encoding.ASCII.GetBytes(text);
            write(_master, bytes, (IntPtr)bytes.Length);
        }

        [Test, Timeout(60000)]
        public void MeterReadingsOnARealPortArriveAsLabelledValues()
        {
            _master = posix_openpt(2 | 0x100);
            // grantpt and unlockpt must both succeed before the serial port can open the slave
            // named by ptsname.
            Assert.IsTrue(_master >= 0 && grantpt(_master) == 0 && unlockpt(_master) == 0);
            string port = Marshal.PtrToStringAnsi(ptsname(_master));

            List<string> readings = new List<string>();
            YSIInterface.SensorDataEventHandler collect = (sender, data, ids) =>
            {
                // Locked because the event can run off the test thread. Each value is paired with
                // the label of the id at the same index, as in 'Temp C=7.25;'.
                lock (readings) readings.Add(string.Concat(data.Select((d, i) => _ysi.GetDataParameterLabel(ids[i]) + "=" + d + ";")));
            };
            YSIInterface.SensorDataEvent += collect;
            _ysi = new YSIInterface();
            _ysi.UseDemoPort = false;
            _ysi.SetDataPort(port);
            _ysi.Start();
            Assert.IsTrue(_ysi.IsDataPortOpen());

            StringBuilder fromPc = new StringBuilder();
            Thread device = new Thread(() =>
            {
                byte[] buffer = new byte[64];
                long n;
                // read returns 0 or a negative count once the master is closed or fails, which
                // ends the loop.
                while ((n = (long)read(_master, buffer, (IntPtr)buffer.Length)) > 0)
                    lock (fromPc) fromPc.Append(Encoding.ASCII.GetString(buffer, 0, (int)n));
            }) { IsBackground = true };
            device.Start();

            Send("#\r\n1\r\n");
            // Polls for up to five seconds for the interface's init string, which must contain
            // 'run\r'.
            Stopwatch watch = Stopwatch.StartNew();
            Func<string> received = () => { lock (fromPc) return fromPc.ToString(); };
            while (!received().Contains("run\r") && watch.Elapsed.TotalSeconds < 5) Thread.Sleep(50);
            Assert.That(received(), Does.Contain("run\r"), "the init string did not reach the meter");

            // The 'no reading' line must yield no event, and '7.25 8.10' must yield exactly one
            // reading with two labelled values.
            Send("no reading\r\n7.25 8.10\r\n");
            watch.Restart();
            while (watch.Elapsed.TotalSeconds < 5 && readings.Count == 0) Thread.Sleep(50);
            YSIInterface.SensorDataEvent -= collect;
            Assert.That(readings, Is.EqualTo(new[] { "Temp C=7.25;SpCond mS/cm=8.10;" }));
        }
    }
}
