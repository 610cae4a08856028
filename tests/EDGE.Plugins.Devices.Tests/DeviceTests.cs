/*
 * Runs the barcode scanner and range finder plugins against a Python script started as a child
 * process, whose first output line is taken as the port name. Both managers are shared singletons,
 * and their DataRecieved handlers are hooked once, so SetUp empties the event queues and resets
 * the Main instance. That reset gives Main a Readings table of four rows and the locations L1 and
 * L2. Most tests follow the same path: ScanBarcode, then WaitFor, then checks on the tab queues,
 * the event queues, the intelligent bar lines or Values. TearDown closes both ports and kills the
 * script.
 */
extern alias Barcode;
extern alias RangeFinder;
using System;
using System.Collections.Concurrent;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using NUnit.Framework;
using SyreRa.Common;
using SyreRa.EDGE;
using SyreRa.EDGE.Forms;
using SyreRa.EDP;
using BarcodeManager = Barcode::EDGE.Plugins.Devices.ComCommunication.CommManager;
using BarcodeDialog = Barcode::EDGE.Plugins.Devices.ComCommunication.OptionDialog;
using RangeManager = RangeFinder::EDGE.Plugins.Devices.ComCommunication.CommManager;
using ReadingType = Barcode::EDGE.Plugins.Devices.ComCommunication.CommManager.ScannedReadingType;

namespace EDGE.Plugins.Devices.Tests
{
    /// <summary>
    /// Receives both kinds of data and keeps them in separate queues, so a test can tell which
    /// plugin's values reached the selected tab. The queues are concurrent so the test thread can
    /// read them while values are added elsewhere.
    /// </summary>
    public class ReceivingTab : IRecieveBarcodeData, IRecieveRangeFinderData
    {
        public readonly ConcurrentQueue<string> Barcodes = new ConcurrentQueue<string>();
        public readonly ConcurrentQueue<string> Ranges = new ConcurrentQueue<string>();

        public void DisplayBarcodeData(string scannedValue) { Barcodes.Enqueue(scannedValue); }

        public void DisplayData(string scannedValue) { Ranges.Enqueue(scannedValue); }
    }

    [TestFixture]
    public partial class DeviceTests
    {
        /// <summary>
        /// The file is deleted before and after the fixture, so a save from another run cannot feed
        /// Load.
        /// </summary>
        private static string SettingsPath => Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "settings.xml");
        /// <summary>
        /// Filled by the handlers added in OneTimeSetUp and emptied in SetUp, because those
        /// handlers stay attached across tests.
        /// </summary>
        private readonly ConcurrentQueue<string> _barcodeEvents = new ConcurrentQueue<string>();
        private readonly ConcurrentQueue<string> _rangeEvents = new ConcurrentQueue<string>();
        private BarcodeManager _barcode;
        private RangeManager _range;
        private ReceivingTab _tab;
        private Process _device;
        private EddTable _readings;

        [OneTimeSetUp]
        public void OneTimeSetUp()
        {
            File.Delete(SettingsPath);
            _barcode = BarcodeManager.CommManagerInstance;
            _range = RangeManager.CommManagerInstance;
            _barcode.DataRecieved += (s, e) => _barcodeEvents.Enqueue(e.ScannedData);
            _range.DataRecieved += (s, e) => _rangeEvents.Enqueue(e.ScannedData);
        }

        [OneTimeTearDown]
        public void OneTimeTearDown()
        {
            File.Delete(SettingsPath);
        }

        [SetUp]
        public void SetUp()
        {
            _tab = new ReceivingTab();
            // Because || short-circuits, barcode events are drained first and range events only
            // once that queue is empty; the loop ends when both queues are empty.
            while (_barcodeEvents.TryDequeue(out _) || _rangeEvents.TryDequeue(out _)) { }
            // These three properties are changed by tests on the shared manager, so each test
            // starts from single reading, a "|" separator and no mappings.
            _barcode.ReadingTypeValue = ReadingType.single;
            _barcode.Seperator = "|";
            _barcode.DataMappingList = new BarcodeManager.DataMappingCollection();

            var edd = new EddFormatDefinition();
            _readings = new EddTable("Readings");
            _readings.Columns.Add("sys_loc_code");
            _readings.Columns.Add("depth");
            _readings.Columns.Add("value");
            // For "L1|5" the split gives L1 and 5 with an empty value, so Values starts as ",,,"
            // for the four rows.
            foreach (var row in new[] { "L1|5", "L1|6", "L2|5", "L2|6" })
                _readings.Rows.Add(row.Split('|')[0], row.Split('|')[1], "");
            edd.Tables.Add(_readings);
            Main main = Main.GetInstance();
            main.SetSelectedITabForm(_tab);
            // LocationColKey names the column that mapped scans use to pick the location.
            main.SetFormat(new Format { Edd = edd, LocationColKey = "sys_loc_code" });
            var locations = new DataTable();
            locations.Columns.Add("sys_loc_code");
            locations.Rows.Add("L1");
            locations.Rows.Add("L2");
            main.GetLocationChooser().SetLocations(locations.Rows.Cast<DataRow>(), "sys_loc_code");
            // Cleared so that BarLines holds only this test's messages.
            main.GetIntelligentBar().Items.Clear();
        }

        [TearDown]
        public void TearDown()
        {
            _barcode.ClosePort();
            _range.ClosePort();
            // _device is null before the first device starts and may already have exited.
            if (_device != null && !_device.HasExited)
                _device.Kill();
        }

        /// <summary>
        /// Starts python3 with the script four folders above the test directory and passes eol in
        /// quotes, exactly as the characters in the string. It returns the script's first output
        /// line as the port name.
        /// </summary>
        private string StartDevice(string eol)
        {
            string script = Path.GetFullPath(Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../../stubs/Devices/device.py"));
            _device = Process.Start(new ProcessStartInfo("python3", "\"" + script + "\" --eol \"" + eol + "\"")
            {
                UseShellExecute = false,
                RedirectStandardInput = true,
                RedirectStandardOutput = true
            });
            // Blocks until the script writes a line; WaitFor's timeout does not cover this read.
            return _device.StandardOutput.ReadLine();
        }

        /// <summary>
        /// The default eol is an empty string. A failed OpenPort fails the test with the manager's
        /// ErrorMessage; WriteLine and Flush then send the scan to the script's input.
        /// </summary>
        private void ScanBarcode(string scan, string eol = "")
        {
            _barcode.PortName = StartDevice(eol);
            Assert.That(_barcode.OpenPort(), Is.True, _barcode.ErrorMessage);
            _device.StandardInput.WriteLine(scan);
            _device.StandardInput.Flush();
        }

        /// <summary>
        /// Polls every 50 ms for up to 10 s. The condition is checked once more after the loop, so
        /// one that turns true at the deadline still passes.
        /// </summary>
        private static void WaitFor(Func<bool> condition)
        {
            var watch = Stopwatch.StartNew();
            while (!condition() && watch.ElapsedMilliseconds < 10000)
                Thread.Sleep(50);
            Assert.That(condition(), Is.True, "timed out");
        }

        /// <summary>
        /// Casts every bar item to string, so a non-string item throws.
        /// </summary>
        private static string[] BarLines => Main.GetInstance().GetIntelligentBar().Items.Cast<string>().ToArray();

        /// <summary>
        /// Joins the value column in row order L1/5, L1/6, L2/5, L2/6; for example ",,42," means
        /// only the L2 row at depth 5 got 42.
        /// </summary>
        private string Values => string.Join(",", _readings.Rows.Cast<DataRow>().Select(r => r["value"]));

        /// <summary>
        /// Loads each built plugin from the output folder and reads its static DisplayName and
        /// DisplayIcon by reflection. A missing property makes GetProperty return null, and the
        /// test then fails with a null reference.
        /// </summary>
        [TestCase("EDGE.Plugins.Devices.Barcode_Scanner.dll", "Barcode Scanner")]
        [TestCase("EDGE.Plugins.Devices.Range_Finder.dll", "Range Finder")]
        public void HostListsEachPluginByNameAndIcon(string file, string name)
        {
            string path = Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../../out/EDGE/Plugins/Devices", file);
            Type values = Assembly.LoadFrom(path).GetType("EDGE.Plugins.Devices.ComCommunication.ComCommunicationValues");

            Assert.That(values.GetProperty("DisplayName").GetValue(null), Is.EqualTo(name));
            Assert.That(values.GetProperty("DisplayIcon").GetValue(null), Is.InstanceOf<System.Drawing.Image>());
        }

        [Test]
        public void BarcodeScanFromDeviceReachesSelectedTabAndEvent()
        {
            ScanBarcode("ABC123", "\\r\\n");

            WaitFor(() => _barcodeEvents.Count == 1);
            Assert.That(_tab.Barcodes, Is.EqualTo(new[] { "ABC123" }));
            Assert.That(_barcodeEvents, Is.EqualTo(new[] { "ABC123" }));
        }

        [Test]
        public void RangeFinderReadingFromDeviceReachesSelectedTabAndEvent()
        {
            _range.ReadingTypeValue = RangeManager.ScannedReadingType.single;
            _range.PortName = StartDevice("\\r\\n");
            Assert.That(_range.OpenPort(), Is.True, _range.ErrorMessage);
            _device.StandardInput.WriteLine("12.5 M");
            _device.StandardInput.Flush();

            WaitFor(() => _rangeEvents.Count == 1);
            Assert.That(_tab.Ranges, Is.EqualTo(new[] { "12.5 M" }));
            // Checks that a range reading is not routed to the barcode receiver.
            Assert.That(_tab.Barcodes, Is.Empty);
        }

        /// <summary>
        /// With pick 1 the dialog should pass on "B" from A, B and C; with -1 the dialog is
        /// cancelled and nothing should arrive.
        /// </summary>
        [TestCase(1, "B")]
        [TestCase(-1, null)]
        public void DialogOffersThePiecesAndPassesOnThePick(int pick, string expected)
        {
            _barcode.ReadingTypeValue = ReadingType.multiDialog;
            ScanBarcode("A|B|C");

            BarcodeDialog dialog = null;
            // Waits for the handle as well, since Invoke needs a created window handle.
            WaitFor(() => (dialog = Application.OpenForms.OfType<BarcodeDialog>().FirstOrDefault()) != null && dialog.IsHandleCreated);
            string[] offered = null;
            // Runs on the dialog's own thread, where its list is read and its buttons are clicked.
            dialog.Invoke((MethodInvoker)delegate
            {
                ListBox list = dialog.Controls.OfType<ListBox>().First();
                offered = list.Items.Cast<string>().ToArray();
                if (pick < 0)
                {
                    dialog.CancelButton.PerformClick();
                    return;
                }
                list.SelectedIndex = pick;
                dialog.AcceptButton.PerformClick();
            });

            Assert.That(offered, Is.EqualTo(new[] { "A", "B", "C" }));
            WaitFor(() => !Application.OpenForms.OfType<BarcodeDialog>().Any());
            // On cancel there is no event to wait for, so a fixed 200 ms pause gives a late value
            // time to show up before the tab queue is asserted empty.
            if (expected != null)
                WaitFor(() => _barcodeEvents.Count == 1);
            else
                Thread.Sleep(200);
            Assert.That(_tab.Barcodes, Is.EqualTo(expected == null ? new string[0] : new[] { expected }));
            Assert.That(_barcodeEvents, Is.EqualTo(_tab.Barcodes));
        }

        [Test]
        public void MappedScanSelectsLocationAndWritesItsFilteredRow()
        {
            _barcode.ReadingTypeValue = ReadingType.multiMapping;
            // Each entry is table|column|position|flag. From "L2|5|42", position 1 selects L2,
            // position 2 (flagged True) filters on depth 5, and position 3 writes 42 to that row
            // only.
            BarcodeManager.DataMappingCollection.Parse("Readings|sys_loc_code|1|False,Readings|depth|2|True,Readings|value|3|False", out var maps);
            _barcode.DataMappingList = maps;
            ScanBarcode("L2|5|42");

            WaitFor(() => BarLines.Length == 2);
            Assert.That(Main.GetInstance().GetLocationChooser().GetSelectedLocations().Select(r => r["sys_loc_code"]), Is.EqualTo(new[] { "L2" }));
            Assert.That(Values, Is.EqualTo(",,42,"));
            Assert.That(BarLines, Has.None.Contains("[Readings][depth]"));
            Assert.That(_barcodeEvents.Single(), Does.Contain("Column Name:value; Position:3; Value:42"));
        }

        [Test]
        public void MappedScanWithTwoLocationsChangesOnlyRowsMatchingTheFilter()
        {
            _barcode.ReadingTypeValue = ReadingType.multiMapping;
            BarcodeManager.DataMappingCollection.Parse("Readings|depth|1|True,Readings|value|2|False", out var maps);
            _barcode.DataMappingList = maps;
            // Indexes 0 and 1 are L1 and L2, in the order given to SetLocations.
            ListBox chooser = Main.GetInstance().GetLocationChooser().Controls.OfType<ListBox>().First();
            chooser.SetSelected(0, true);
            chooser.SetSelected(1, true);
            ScanBarcode("5|42");

            WaitFor(() => BarLines.Length == 1);
            // With both locations selected and depth 5 as the filter, both depth-5 rows get 42.
            Assert.That(Values, Is.EqualTo("42,,42,"));
        }

        /// <summary>
        /// Each case names the bar line expected for a mapping that cannot be placed from "5|42",
        /// such as a position past the two parts, a table missing from the format, or no selected
        /// location. Values must stay ",,,".
        /// </summary>
        [TestCase("Readings|value|3|False", true, "Barcode Scanner: Item position not in scanned value [Readings][value]")]
        [TestCase("Readings|depth|3|True,Readings|value|1|False", true, "Barcode Scanner: Item position not in scanned value [Readings][value]")]
        [TestCase("Samples|value|1|False", true, "Barcode Scanner: Unable to find [Samples][value] in current format")]
        [TestCase("Readings|value|1|False", false, "Barcode Scanner: No location selected")]
        public void MappedScanThatCannotBePlacedIsReportedAndChangesNothing(string mappings, bool selectLocation, string line)
        {
            _barcode.ReadingTypeValue = ReadingType.multiMapping;
            BarcodeManager.DataMappingCollection.Parse(mappings, out var maps);
            _barcode.DataMappingList = maps;
            if (selectLocation)
                Main.GetInstance().GetLocationChooser().SelectLocation("L1");
            ScanBarcode("5|42");

            WaitFor(() => BarLines.Contains(line));
            Assert.That(Values, Is.EqualTo(",,,"));
        }

        [Test]
        public void SettingsAreSavedAndReadBackUnderEachPluginsKey()
        {
            // Sets non-default values on both managers and saves them. It then reads the file to
            // check the per-plugin key prefixes, changes the values again and reloads through the
            // private Load.
            BarcodeManager.DataMappingCollection.Parse("Readings|depth|2|True,Readings|value|1|False", out var maps);
            _barcode.BaudRate = 19200;
            _barcode.Parity = "Even";
            _barcode.StopBits = "Two";
            _barcode.PortName = "/dev/ttyUSB7";
            _barcode.DataBits = 7;
            _barcode.Seperator = ";";
            _barcode.ReadingTypeValue = ReadingType.multiMapping;
            _barcode.DataMappingList = maps;
            _range.BaudRate = 4800;
            _barcode.Save();
            _range.Save();

            CurrentUser user = CurrentUser.GetCurrentUser(SettingsPath);
            Assert.That(user.GetValue("BarcodeScanner_BAUDRATE", null), Is.EqualTo("19200"));
            Assert.That(user.GetValue("RangeFinder_BAUDRATE", null), Is.EqualTo("4800"));

            // The values are changed so that the final assert can only pass if Load restores them
            // from the file.
            _barcode.BaudRate = _range.BaudRate = 9600;
            _barcode.Parity = "None";
            _barcode.StopBits = "One";
            _barcode.DataMappingList = new BarcodeManager.DataMappingCollection();
            // NonPublic | Instance is needed to find the private Load; a renamed method makes
            // GetMethod return null.
            typeof(BarcodeManager).GetMethod("Load", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(_barcode, null);
            typeof(RangeManager).GetMethod("Load", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(_range, null);

            // DataMappingList.ToString is compared with the text that was parsed, so the mappings
            // must round-trip to the same string.
            Assert.That(new object[] { _barcode.BaudRate, _barcode.Parity, _barcode.StopBits, _barcode.PortName, _barcode.DataBits, _barcode.Seperator, _barcode.ReadingTypeValue, _barcode.DataMappingList.ToString(), _range.BaudRate },
                Is.EqualTo(new object[] { 19200, "Even", "Two", "/dev/ttyUSB7", 7, ";", ReadingType.multiMapping, "Readings|depth|2|True,Readings|value|1|False", 4800 }));
        }

        [Test]
        public void PortThatCannotBeOpenedGivesTheErrorMessage()
        {
            // OpenPort reports a port that cannot be opened by returning false, leaving Connected
            // false and putting the exception type name in ErrorMessage.
            _barcode.PortName = "/dev/no-such-tty";

            Assert.That(_barcode.OpenPort(), Is.False);
            Assert.That(_barcode.Connected, Is.False);
            Assert.That(_barcode.ErrorMessage, Does.Contain("IOException"));
        }

        /// <summary>
        /// Two valid entries give true with 2 maps; "x" as a position gives false with only the
        /// first entry kept; an entry of three parts gives false with none.
        /// </summary>
        [TestCase("T|C|2|True,T|D|1|False", true, 2)]
        [TestCase("T|C|2|True,T|D|x|False", false, 1)]
        [TestCase("T|C|2", false, 0)]
        public void MappingsParse(string text, bool ok, int count)
        {
            Assert.That(BarcodeManager.DataMappingCollection.Parse(text, out var maps), Is.EqualTo(ok));
            Assert.That(maps.Count, Is.EqualTo(count));
        }
    }
}
