/*
 * Tests the YSI utility's MainForm through ISensorUtility with a stub receiver, finding controls
 * by name and clicking them. MessageBoxHelper.Answer captures each message text instead of showing
 * a dialog. Readings come either from demo mode after the demo port is opened, or from
 * RaiseSensorDataEvent called directly. Expected messages are read from the utility's own
 * resources, so they match whatever text those resources hold.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Reflection;
using System.Resources;
using System.Windows.Forms;
using FDCS_CLIENT;
using NUnit.Framework;
using SyreRa.EDGE.Helpers;

namespace SyreRa.EDGE.Sensors.YSI.Utility.Tests
{
    // Drives the utility the way the host's sensor manager does: create MainForm, optionally
    // EnableDemoMode, SetReceiver, SetSensor, GetForm().Show(); then clicks its buttons.
    [TestFixture, Apartment(System.Threading.ApartmentState.STA)]
    public class SensorUtilityTests
    {
        /// <summary>
        /// Receiver stub that accepts data while Refusal is null, otherwise refuses with Refusal as
        /// the reason, and keeps every entry it is handed.
        /// </summary>
        private class FieldResults : IReceiverSensorData
        {
            public string Refusal;
            public readonly List<SensorDataEntry> Received = new List<SensorDataEntry>();

            public bool IsValidToReceiveSensorData(ref string reason)
            {
                if (Refusal == null) return true;
                reason = Refusal;
                return false;
            }

            public void ReceiveSensorDataEntry(ref SensorDataEntry sde) { Received.Add(sde); }
            public void ReceiveSampleData(Dictionary<string, string> sampleData) { }
        }

        /// <summary>
        /// Reads the utility assembly's resource strings so expected messages compare against the
        /// form's own text.
        /// </summary>
        private static readonly ResourceManager Strings = new ResourceManager(
            "SyreRa.EDGE.Sensors.YSI.Utility.Properties.Resources", typeof(MainForm).Assembly);

        private MainForm _form;
        private FieldResults _receiver;
        private string _message;

        private void Open(bool demo, bool withReceiver = true)
        {
            _receiver = new FieldResults();
            _form = new MainForm();
            ISensorUtility utility = _form;
            if (demo) utility.EnableDemoMode();
            if (withReceiver)
            {
                IReceiverSensorData receiver = _receiver;
                utility.SetReceiver(ref receiver);
            }
            // The sensor's name comes back on each entry, as the demo test checks.
            Sensor sensor = new Sensor { Name = "YSI 556" };
            utility.SetSensor(ref sensor);
            utility.GetForm().Show();
            Application.DoEvents();
        }

        /// <summary>
        /// Searches nested controls too; Single throws unless exactly one control has the name.
        /// </summary>
        private T Find<T>(string name) where T : Control
        {
            return (T)_form.Controls.Find(name, true).Single();
        }

        private ListView List { get { return Find<ListView>("listEntries"); } }

        private void Click(string button)
        {
            // Cleared first so that any message seen after the click came from this click.
            _message = null;
            Find<Button>(button).PerformClick();
            // Pumps the message queue so that work the click posts is done before the test checks.
            Application.DoEvents();
        }

        private void Reading(params string[] values)
        {
            // Ids are taken in order and cut to the number of values. So Reading("20") sends Temp
            // C only, and Reading("21", "7.1") sends Temp C and pH.
            string[] ids = { _form.ysiInterface.GetDataParameterId("Temp C"), _form.ysiInterface.GetDataParameterId("pH") };
            _form.ysiInterface.RaiseSensorDataEvent(this, values, ids.Take(values.Length).ToArray());
        }

        private void WaitFor(Func<bool> condition, int seconds)
        {
            Stopwatch watch = Stopwatch.StartNew();
            // Keeps pumping messages while waiting so the form goes on handling events. A
            // condition that never holds just waits out the full time.
            while (!condition() && watch.Elapsed.TotalSeconds < seconds)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(50);
            }
        }

        [SetUp]
        public void SetUp()
        {
            // Records the text and answers OK so no modal box blocks the test.
            MessageBoxHelper.Answer = (text, buttons) => { _message = text; return DialogResult.OK; };
        }

        [TearDown]
        public void TearDown()
        {
            if (_form != null && !_form.IsDisposed) _form.Close();
            // The form is disposed even when it has already closed itself, as buttonClose does.
            if (_form != null) _form.Dispose();
            // The static event is cleared, so no form of this test gets the next test's readings.
            typeof(YSIInterface).GetField("SensorDataEvent", BindingFlags.Static | BindingFlags.NonPublic).SetValue(null, null);
            MessageBoxHelper.Answer = null;
        }

        [Test]
        public void DemoMeterReadingsArriveWithLabelsUntilDisconnect()
        {
            Open(demo: true);
            Assert.AreEqual("EDGE YSI 556 Utility", _form.Text);
            Find<ComboBox>("comboPorts").SelectedItem = YSIInterface.PORT_DEMO_PREFIX;
            Click("buttonPortOpen");
            Assert.IsNull(_message);
            Assert.IsFalse(Find<Button>("buttonPortOpen").Enabled);

            // Waits up to ten seconds for the first demo reading, and exactly one entry must be
            // listed by then.
            WaitFor(() => List.Items.Count > 0, 10);

            Assert.AreEqual(1, List.Items.Count);
            SensorDataEntry entry = (SensorDataEntry)List.Items[0].Tag;
            Assert.AreEqual(new[] { "Temp C", "SpCond mS/cm", "pH" }, entry.Entries.Select(r => r.Name).ToArray());
            Assert.AreEqual(new[] { 11.1, 22.2, 33.3 }, entry.Entries.Select(r => double.Parse(r.Value)).ToArray());
            Assert.AreEqual("YSI 556", entry.Sensor.Name);

            Click("buttonPortClose");
            Assert.IsTrue(Find<Button>("buttonPortOpen").Enabled);
            int count = List.Items.Count;
            // After disconnecting, three more seconds of pumping must add no entries.
            WaitFor(() => false, 3);
            Assert.AreEqual(count, List.Items.Count);
        }

        [Test]
        public void ImportHandsSelectedNewEntriesToReceiverAndMarksThem()
        {
            Open(demo: false);
            Reading("20");
            Reading("21", "7.1");
            Reading("22");
            // The second tab imports the selected entries rather than just the newest one.
            Find<TabControl>("tabControl").SelectedIndex = 1;
            List.Items[0].Selected = true;
            List.Items[2].Selected = true;

            Click("buttonImport");

            Assert.IsNull(_message);
            Assert.AreEqual(new[] { "20", "22" }, _receiver.Received.Select(e => e.Entries[0].Value).ToArray());
            // The fourth column marks imported entries 'Yes', and the unselected middle entry
            // stays blank.
            Assert.AreEqual(new[] { "Yes", "", "Yes" }, List.Items.Cast<ListViewItem>().Select(i => i.SubItems[3].Text).ToArray());

            List.Items[1].Selected = true;
            Click("buttonImport");
            Assert.AreEqual("21", _receiver.Received.Last().Entries[0].Value);
            Assert.AreEqual(new[] { "Temp C", "pH" }, _receiver.Received.Last().Entries.Select(r => r.Name).ToArray());

            // With only already-imported entries selected, nothing more is sent, and the message
            // asks for an item that has not been imported.
            Click("buttonImport");
            Assert.AreEqual(Strings.GetString("msg_SelectAtLeastItemThatHasNotImport"), _message);
            Assert.AreEqual(3, _receiver.Received.Count);
        }

        [Test]
        public void ControlTabImportsNewestReadingOnce()
        {
            Open(demo: false);
            Reading("20");
            Reading("23");

            // On the default first tab only the newest reading, 23, is imported. A second click
            // sends nothing and reports that the visible values are already imported.
            Click("buttonImport");
            Assert.AreEqual(new[] { "23" }, _receiver.Received.Select(e => e.Entries[0].Value).ToArray());
            Assert.AreEqual("Yes", List.Items[0].SubItems[3].Text);

            Click("buttonImport");
            Assert.AreEqual(Strings.GetString("msg_VisibleValuesImported"), _message);
            Assert.AreEqual(1, _receiver.Received.Count);
        }

        [Test]
        public void ValuesBeyondTheParameterIdsAreNumbered()
        {
            Open(demo: false);
            // Two values with one id, so the unmatched second value is named 'Param 1'.
            _form.ysiInterface.RaiseSensorDataEvent(this, new[] { "20", "5" }, new[] { _form.ysiInterface.GetDataParameterId("Temp C") });

            SensorDataEntry entry = (SensorDataEntry)List.Items[0].Tag;
            Assert.AreEqual(new[] { "Temp C", "Param 1" }, entry.Entries.Select(r => r.Name).ToArray());
        }

        [TestCase("noPort", "msg_SelectCOMPort", null)]
        [TestCase("noReceiver", "msg_NoSensorDataReceiverAssigned", null)]
        [TestCase("refusedWithReason", "msg_UnableToImportData", "no sample selected")]
        [TestCase("refused", "msg_UnableToImportDataEDGE", null)]
        [TestCase("nothingReceived", "msg_NoSensorDataImport", null)]
        [TestCase("nothingSelected", "msg_SelectAtLeast1Item", null)]
        public void ErrorPathsGiveTheCodesMessages(string situation, string resource, string reason)
        {
            // For noReceiver the stub is built but never set, so its Received list stays empty.
            Open(demo: true, withReceiver: situation != "noReceiver");
            if (situation == "noPort")
            {
                Find<ComboBox>("comboPorts").SelectedItem = null;
                Click("buttonPortOpen");
            }
            else
            {
                // A null reason becomes an empty Refusal, which must select the message that has
                // no reason.
                if (situation.StartsWith("refused")) _receiver.Refusal = reason ?? "";
                if (situation != "nothingReceived") Reading("20");
                if (situation == "nothingSelected") Find<TabControl>("tabControl").SelectedIndex = 1;
                Click("buttonImport");
            }

            // string.Format puts the reason into the resource text, and a null reason formats as
            // empty.
            Assert.AreEqual(string.Format(Strings.GetString(resource), reason), _message);
            Assert.IsEmpty(_receiver.Received);
        }

        [Test]
        public void DemoPortsEnabledAfterLoadAppearOnRefresh()
        {
            Open(demo: false);
            ComboBox ports = Find<ComboBox>("comboPorts");
            // Demo mode enabled after the form loads does not add the demo port until the list is
            // refreshed.
            Assert.IsFalse(ports.Items.Contains(YSIInterface.PORT_DEMO_PREFIX));

            ((ISensorUtility)_form).EnableDemoMode();
            Click("buttonPortRefresh");

            Assert.IsTrue(ports.Items.Contains(YSIInterface.PORT_DEMO_PREFIX));
            // A refresh still lists every serial port the system reports.
            CollectionAssert.IsSubsetOf(System.IO.Ports.SerialPort.GetPortNames(), ports.Items);
        }

        [Test]
        public void CloseClosesThePortAndHideKeepsTheForm()
        {
            Open(demo: true);
            Click("buttonHide");
            // buttonHide only hides the form, while buttonClose closes the port and disposes the
            // form.
            Assert.IsFalse(_form.Visible);
            Assert.IsFalse(_form.IsDisposed);

            _form.Show();
            Find<ComboBox>("comboPorts").SelectedItem = YSIInterface.PORT_DEMO_PREFIX;
            Click("buttonPortOpen");
            Assert.IsTrue(_form.ysiInterface.IsDataPortOpen());
            Click("buttonClose");
            Assert.IsFalse(_form.ysiInterface.IsDataPortOpen());
            Assert.IsTrue(_form.IsDisposed);
        }
    }
}
