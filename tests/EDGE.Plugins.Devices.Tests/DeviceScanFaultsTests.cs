extern alias Barcode;
using System.Linq;
using System.Reflection;
using NUnit.Framework;
using SyreRa.EDGE.Forms;
using BarcodeManager = Barcode::EDGE.Plugins.Devices.ComCommunication.CommManager;
using ReadingType = Barcode::EDGE.Plugins.Devices.ComCommunication.CommManager.ScannedReadingType;

namespace EDGE.Plugins.Devices.Tests
{
    /// <summary>
    /// A mapped scan is written without its line ending; a device that goes away while connected ends the
    /// polling instead of the program.
    /// </summary>
    public partial class DeviceTests
    {
        [Test]
        public void MappedScanWritesTheValueWithoutTheLineEnding()
        {
            _barcode.ReadingTypeValue = ReadingType.multiMapping;
            BarcodeManager.DataMappingCollection.Parse("Readings|sys_loc_code|1|False,Readings|depth|2|True,Readings|value|3|False", out var maps);
            _barcode.DataMappingList = maps;
            ScanBarcode("L2|5|15.75", "\\r\\n");

            WaitFor(() => BarLines.Length == 2);
            Assert.That(Values, Is.EqualTo(",,15.75,"));
        }

        [Test]
        public void MappedScanWhileNoFormatIsOpenIsReported()
        {
            Main.GetInstance().SetFormat(null);
            _barcode.ReadingTypeValue = ReadingType.multiMapping;
            BarcodeManager.DataMappingCollection.Parse("Readings|sys_loc_code|1|False,Readings|value|2|False", out var maps);
            _barcode.DataMappingList = maps;
            ScanBarcode("L2|42");

            WaitFor(() => BarLines.Contains("Barcode Scanner: No location selected"));
            Assert.That(Values, Is.EqualTo(",,,"));
        }

        /// <summary>
        /// The runner's legacy exception policy hides a crash of the background poll thread, so the poll loop the
        /// connection started is run once more here, on the port whose device has gone.
        /// </summary>
        [Test]
        public void DeviceThatGoesAwayWhileConnectedEndsThePolling()
        {
            ScanBarcode("ABC123");
            WaitFor(() => _barcodeEvents.Count == 1);

            _device.StandardInput.Close();
            WaitFor(() => _device.HasExited);

            MethodInfo poll = typeof(BarcodeManager).GetMethod("PollPort", BindingFlags.NonPublic | BindingFlags.Instance);
            Assert.DoesNotThrow(() => poll.Invoke(_barcode, null));
        }
    }
}
