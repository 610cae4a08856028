/*
 * Starts the sensor utility and the device plug-ins from the host's Tools and Devices menus,
 * loading them from the built out/EDGE tree, and checks that the readings they deliver land in the
 * EDD tables. The plug-ins are loaded once per run under a static flag. Each test's setup routes
 * message boxes into Messages, and its teardown disconnects the scanner and kills the device
 * process. The scanner test starts a Python script for each run: the first line it prints is the
 * port to use, and each line written to its standard input is read as one scan.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using NUnit.Framework;
using SyreRa.EDGE.Forms;
using SyreRa.EDGE.GenericForms.Forms;
using SyreRa.EDGE.Helpers;

namespace EDGE.Tests
{
	/// <summary>The sensor utility (007) and the device plug-ins (006/009) as the host's menus start them, from the built tree out/EDGE.</summary>
	[TestFixture]
	public class SensorAndDeviceMenuTests : HostFixture
	{
		/// <summary>
		/// Static, so the flag is shared by every instance of the fixture and the plug-ins are
		/// added only on the first setup.
		/// </summary>
		private static bool _loaded;
		/// <summary>
		/// Four levels above the test directory, then out/EDGE.
		/// </summary>
		private static string OutEdge => Path.GetFullPath(Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../../out/EDGE"));
		/// <summary>
		/// Set only by the scanner test; teardown kills it if it is still running.
		/// </summary>
		private Process _device;
		/// <summary>
		/// Mirrors the Connected toggle so that teardown knows whether one more click is needed to
		/// disconnect.
		/// </summary>
		private bool _connected;

		[SetUp]
		public void LoadPlugins()
		{
			// Set before the early return so that in every test each message box is recorded and
			// answered OK.
			MessageBoxHelper.Answer = (text, buttons) => { Messages.Add(text); return DialogResult.OK; };
			if (_loaded)
				return;
			_loaded = true;
			Main.AddSensorUtilities(OutEdge);
			Main.AddDevicePlugins(Path.Combine(OutEdge, "Plugins", "Devices"));
		}

		[TearDown]
		public void StopDevice()
		{
			MessageBoxHelper.Answer = null;
			// Clicking Connected again disconnects, so the next test starts with the scanner
			// disconnected.
			if (_connected)
				ClickDevice("Barcode Scanner", "Connected");
			if (_device != null && !_device.HasExited)
				_device.Kill();
		}

		/// <summary>
		/// Walks the main menu one level per text and ignores "&amp;" mnemonics, so ("Devices",
		/// "Barcode Scanner", "Connected") reaches the toggle; Single throws if a level has no
		/// match or more than one.
		/// </summary>
		private ToolStripMenuItem Menu(params string[] path)
		{
			ToolStripItemCollection items = Main.MainMenuStrip.Items;
			ToolStripMenuItem item = null;
			foreach (string text in path)
			{
				item = items.OfType<ToolStripMenuItem>().Single(i => i.Text.Replace("&", "") == text);
				items = item.DropDownItems;
			}
			return item;
		}

		private void ClickDevice(string device, string item)
		{
			Menu("Devices", device, item).PerformClick();
			// Connected is a toggle, so every click flips the flag.
			if (item == "Connected")
				_connected = !_connected;
		}

		/// <summary>
		/// Pumps the message loop every 50 ms for up to 12 s so that UI-thread work can run, then
		/// checks once more and fails with "timed out".
		/// </summary>
		private static void WaitFor(Func<bool> condition)
		{
			Stopwatch watch = Stopwatch.StartNew();
			while (!condition() && watch.Elapsed.TotalSeconds < 12)
			{
				Application.DoEvents();
				Thread.Sleep(50);
			}
			Assert.That(condition(), Is.True, "timed out");
		}

		/// <summary>Fills the plug-in's settings dialog as the user does and presses OK.</summary>
		private void Settings(string device, string port, string readingType, string separator, string mappings)
		{
			// The settings dialog is modal, so ClickDevice does not return until it closes; the
			// timer started beforehand ticks inside that dialog's loop and fills it in.
			using (System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 100 })
			{
				timer.Tick += (s, e) =>
				{
					Form dialog = Application.OpenForms.OfType<DevicePortSettings>().FirstOrDefault();
					if (dialog == null)
						return;
					// Stopped on the first tick that finds the dialog, so the dialog is filled
					// only once.
					timer.Stop();
					Find<ComboBox>(dialog, "port").Text = port;
					Find<ComboBox>(dialog, "readingType").SelectedItem = readingType;
					Find<TextBox>(dialog, "separator").Text = separator;
					Find<TextBox>(dialog, "mappings").Text = mappings;
					Find<Button>(dialog, "ok").PerformClick();
				};
				timer.Start();
				ClickDevice(device, "Settings...");
			}
		}

		private void Scan(string text)
		{
			_device.StandardInput.WriteLine(text);
			// Flushed so the script receives the line immediately.
			_device.StandardInput.Flush();
		}

		private Form OpenUtility()
		{
			Menu("Tools", "YSI Utility (Demo)...").PerformClick();
			// The utility is matched by its full type name and by being visible; Single requires
			// exactly one visible instance.
			return Application.OpenForms.Cast<Form>().Single(f => f.GetType().FullName == "SyreRa.EDGE.Sensors.YSI.Utility.MainForm" && f.Visible);
		}

		[Test]
		public void SensorEntry_DemoUtilityOnSelectedFieldSamplesTab_ImportReachesFieldResults_HiddenKeptClosedRenewed()
		{
			Form tab = Show<Form>("TabFieldSamples");
			// S2 is selected before the utility opens, and the imported readings are expected to
			// go to that sample.
			Select(Find<UltraGrid>(tab, "gridSamples"), r => r.Cells["master|FieldSample_v1|sys_sample_code"].Text == "S2");

			Form utility = OpenUtility();
			Assert.That(utility.Text, Is.EqualTo("EDGE YSI Utility"));
			Find<ComboBox>(utility, "comboPorts").SelectedItem = "DEMO";
			Find<Button>(utility, "buttonPortOpen").PerformClick();
			ListView received = Find<ListView>(utility, "listEntries");
			// Waits until the DEMO port has produced at least one entry to import.
			WaitFor(() => received.Items.Count > 0);
			Find<Button>(utility, "buttonImport").PerformClick();
			Find<Button>(utility, "buttonHide").PerformClick();

			Assert.That(Messages, Is.Empty);
			// Values are parsed and printed again so that a stored "11.10" still compares as 11.1;
			// the three readings must arrive in this order.
			Assert.That(Rows(Table("FieldResults_v1"), "sys_sample_code = 'S2'").Select(r => r["cas_rn"] + "=" + double.Parse((string)r["result_value"])),
				Is.EqualTo(new[] { "Temp C=11.1", "SpCond mS/cm=22.2", "pH=33.3" }));
			// Hide keeps the instance, so reopening returns the same form; after Close, the menu
			// has to build a new one.
			Assert.That(OpenUtility(), Is.SameAs(utility));
			Find<Button>(utility, "buttonClose").PerformClick();
			Form next = OpenUtility();
			Assert.That(next, Is.Not.SameAs(utility));
			next.Close();
		}

		[Test]
		public void DeviceMenu_ListsBothPlugins_ScanGoesToSelectedTabCellThenToMappedRows()
		{
			// Exactly two plug-ins are expected, in this order.
			Assert.That(Menu("Devices").DropDownItems.Cast<ToolStripItem>().Select(i => i.Text), Is.EqualTo(new[] { "Barcode Scanner", "Range Finder" }));
			string script = Path.GetFullPath(Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../../stubs/Devices/device.py"));
			_device = Process.Start(new ProcessStartInfo("python3", "\"" + script + "\" --eol \"\"") { UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true });
			// The script's first output line names the port.
			string port = _device.StandardOutput.ReadLine();

			TabGenericProxyMulti equipment = Show<TabGenericProxyMulti>("Equipment_v1");
			// A new Equipment row is added and events are pumped so the grid shows it before its
			// parameter_code cell is made active.
			DataRow row = Table("Equipment_v1").NewRow();
			row["sys_loc_code"] = "MW-1";
			Table("Equipment_v1").Rows.Add(row);
			Application.DoEvents();
			UltraGridCell cell = equipment.Grid.Rows[0].Cells["master|Equipment_v1|parameter_code"];
			equipment.Grid.ActiveCell = cell;
			// Single mode with no separator or mappings: a scan is expected to fill the active
			// cell.
			Settings("Barcode Scanner", port, "single", "", "");
			ClickDevice("Barcode Scanner", "Connected");
			Scan("PH-01");
			WaitFor(() => cell.Text == "PH-01");

			// Disconnects before the mapping settings are applied, then connects again.
			ClickDevice("Barcode Scanner", "Connected");
			// Each mapping is table|column|field position|flag, and mappings are separated by
			// commas; "MW-1|13.5" split on "|" puts field 1 in sys_loc_code and field 2 in
			// water_level_depth.
			Settings("Barcode Scanner", port, "multiMapping", "|", "WaterLevel_v1|sys_loc_code|1|False,WaterLevel_v1|water_level_depth|2|False");
			ClickDevice("Barcode Scanner", "Connected");
			Scan("MW-1|13.5");
			WaitFor(() => Equals(Rows(Table("WaterLevel_v1"), "sys_loc_code = 'MW-1'").Single()["water_level_depth"], "13.5"));
			// The mapped scan is also expected to leave MW-1 as the only selected location.
			Assert.That(Main.GetLocationChooser().GetSelectedLocations().Select(r => r["sys_loc_code"]), Is.EqualTo(new[] { "MW-1" }));
			Assert.That(Messages, Is.Empty);
		}
	}
}
