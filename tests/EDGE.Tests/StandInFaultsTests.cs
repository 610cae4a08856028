/*
 * Repeats jobs of the format's tabs through lower-level paths than JobTests: dropping down a combo
 * and selecting by index, typing one character at a time, clicking a grid row header with raw
 * mouse events, reading the sign dialog's facility list, and changing scanner settings while
 * connected. Each test starts from samples S1 and S2, locations MW-1 and MW-2 and tasks T1 and T2,
 * and checks the EDD rows afterwards.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using NUnit.Framework;
using SyreRa.EDGE.GenericForms;
using SyreRa.EDGE.Helpers;
using SyreRa.EDGE.Forms;

namespace EDGE.Tests
{
	/// <summary>The jobs of the 002 tabs that rest on the host and Infragistics stand-ins.</summary>
	[TestFixture]
	public class StandInFaultsTests : HostFixture
	{
		/// <summary>
		/// Cell key in the grids' "master|table|column" form.
		/// </summary>
		private static string Key(string table, string column) => "master|" + table + "|" + column;

		[Test]
		public void Inspection_ActivityTypeDropDownOpensAndTheChoiceFiltersTheGrid()
		{
			Form tab = Show<Form>("TabInspection");
			UltraComboEditor activity = Find<UltraComboEditor>(tab, "ddlActivityType");
			activity.DroppedDown = true;
			// The editor is handled as a ComboBox so a choice can be made by index, as the
			// drop-down list would make it.
			ComboBox list = activity;
			// The index comes from the display text of the item whose data value is GAUGE.
			list.SelectedIndex = list.Items.IndexOf(activity.Items.Single(i => Equals(i.DataValue, "GAUGE")).DisplayText);
			activity.DroppedDown = false;
			// Events are pumped after the list closes so the filter is applied before the count.
			Application.DoEvents();
			Assert.That(Find<UltraGrid>(tab, "grid").Rows.Count, Is.EqualTo(0));
			list.SelectedIndex = list.Items.IndexOf(activity.Items.Single(i => Equals(i.DataValue, "INSPECT")).DisplayText);
			Assert.That(Find<UltraGrid>(tab, "grid").Rows.Count, Is.EqualTo(1));
		}

		[Test]
		public void WellConstruction_TypingADepthCreatesOneSegmentRow()
		{
			Form tab = Show<Form>("TabWellConstruction");
			SelectLocations("MW-1");
			TextBox grout = Find<UltraTextEditor>(tab, "txtTopOfGrout");
			// Each SelectedText assignment inserts one character as a keystroke would: "3", then
			// ".", then "5".
			foreach (char key in "3.5")
				grout.SelectedText = key.ToString();
			// The keystrokes must produce exactly one GROUTED_ANNULUS row holding the final "3.5",
			// not one row per key.
			Assert.That(Rows(Table("WellConstruction_v1"), "segment_type = 'GROUTED_ANNULUS'").Select(r => r["start_depth"]), Is.EqualTo(new[] { "3.5" }));
		}

		[Test]
		public void WellConstruction_PasteOnAnotherWellTakesTheCopiedTotalDepth()
		{
			// Gives MW-2 a well row and a total depth of 25 first, so the paste has to replace
			// that depth with the copied 30.
			Table("Well_v1").Rows.Add("MW-2");
			Rows(Table("Location_v1"), "sys_loc_code = 'MW-2'").Single()["total_depth"] = "25";
			Form tab = Show<Form>("TabWellConstruction");
			UltraToolbarsManager tools = Field<UltraToolbarsManager>(tab, "_ultraToolbarsManager");
			SelectLocations("MW-1");
			AnswerMessageBoxes(() => tools.Click(tools.Tools["Copy"]));
			SelectLocations("MW-2");
			AnswerMessageBoxes(() => tools.Click(tools.Tools["Paste"]));
			Assert.That(Rows(Table("WellConstruction_v1"), "sys_loc_code = 'MW-2'").Single()["segment_type"], Is.EqualTo("SCREEN"));
			Assert.That(Rows(Table("Location_v1"), "sys_loc_code = 'MW-2'").Single()["total_depth"], Is.EqualTo("30"));
			Assert.That(Find<UltraTextEditor>(tab, "txtBottomOfBoring").Text, Is.EqualTo("30"));
		}

		[Test]
		public void FieldSamples_RowSelectorClickMakesTheRowActiveForAddLine()
		{
			Form tab = Show<Form>("TabFieldSamples");
			UltraGrid samples = Find<UltraGrid>(tab, "gridSamples");
			Select(samples, r => r.Cells[Key("FieldSample_v1", "sys_sample_code")].Text == "S1");
			// The grid's inner DataGridView; each of its rows carries the matching UltraGridRow in
			// Tag.
			DataGridView view = samples.Controls.OfType<DataGridView>().Single();
			int index = view.Rows.Cast<DataGridViewRow>().Single(r => ((UltraGridRow)r.Tag).Cells[Key("FieldSample_v1", "sys_sample_code")].Text == "S2").Index;
			// Column -1 is the row header; the click lands at the centre of S2's header.
			Rectangle header = view.GetCellDisplayRectangle(-1, index, false);
			MouseEventArgs click = new MouseEventArgs(MouseButtons.Left, 1, header.X + header.Width / 2, header.Y + header.Height / 2, 0);
			foreach (string method in new[] { "OnMouseDown", "OnMouseUp", "OnMouseClick" })
				typeof(DataGridView).GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(view, new object[] { click });
			Application.DoEvents();
			Find<ucGridMenu>(tab, "UcGridMenu2").Run(ucGridMenu.GridMenuActions.AddLine);
			// The header click must make S2 the active row, so Add Line creates S2's purge row.
			Assert.That(Rows(Table("WaterLevel_Purge"), "sys_sample_code = 'S2'").Single()["task_code"], Is.EqualTo("T2"));
		}

		[Test]
		public void SignSubmit_PreparedByTaskOffersTheFacility()
		{
			// Adds a facility and gives task T1 a location before signing starts.
			DataRow facility = Table("Facility_ReadOnly").NewRow();
			facility["facility_code"] = "FAC1";
			Table("Facility_ReadOnly").Rows.Add(facility);
			Rows(Table("Task_v1"), "task_code = 'T1'").Single()["sys_loc_code"] = "MW-1";
			string[] shown = null;
			using (Timer timer = new Timer { Interval = 100 })
			{
				timer.Tick += (s, e) =>
				{
					Form top = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal && f.Visible);
					// In the preparation dialog only T1 is checked and the dialog is accepted
					// after the tick returns.
					if (top is SyreRa.EDGE.Forms.SignSubmitPrepare)
					{
						CheckedListBox tasks = top.Controls.OfType<CheckedListBox>().Single();
						for (int i = 0; i < tasks.Items.Count; i++)
							tasks.SetItemChecked(i, tasks.GetItemText(tasks.Items[i]).StartsWith("T1"));
						top.BeginInvoke(new Action(() => ((Button)top.AcceptButton).PerformClick()));
					}
					else if (top != null)
					{
						UltraCombo combo = Find<UltraCombo>(top, "cmbFacility");
						shown = combo.Rows.Cast<UltraGridRow>().Select(r => r.Cells["facility_code"].Text).Concat(new[] { Convert.ToString(combo.Value) }).ToArray();
						top.BeginInvoke(new Action(top.Close));
					}
				};
				timer.Start();
				Main.SignAndSubmit();
			}
			// One offered facility, FAC1, which is also preselected.
			Assert.That(shown, Is.EqualTo(new[] { "FAC1", "FAC1" }));
		}

		/// <summary>
		/// Reaches an item under Devices &gt; Barcode Scanner through the form's menu field; First
		/// throws when it is missing.
		/// </summary>
		private ToolStripItem Scanner(string item) => Field<ToolStripMenuItem>(Main, "_menuDevices").DropDownItems.OfType<ToolStripMenuItem>()
			.First(i => i.Text == "Barcode Scanner").DropDownItems.OfType<ToolStripItem>().First(i => i.Text == item);

		/// <summary>Fills the scanner's settings dialog and presses OK; a dialog that stays open is closed on the next tick.</summary>
		private void ScannerSettings(string port, string readingType, string mappings)
		{
			// When a later tick still finds the dialog open after OK was pressed, it closes the
			// dialog so the click below can return.
			bool pressed = false;
			using (Timer timer = new Timer { Interval = 100 })
			{
				timer.Tick += (s, e) =>
				{
					Form dialog = Application.OpenForms.OfType<DevicePortSettings>().FirstOrDefault();
					if (dialog != null && pressed)
						dialog.Close();
					else if (dialog != null)
					{
						pressed = true;
						Find<ComboBox>(dialog, "port").Text = port;
						Find<ComboBox>(dialog, "readingType").SelectedItem = readingType;
						Find<TextBox>(dialog, "separator").Text = "|";
						Find<TextBox>(dialog, "mappings").Text = mappings;
						Find<Button>(dialog, "ok").PerformClick();
					}
				};
				timer.Start();
				Scanner("Settings...").PerformClick();
			}
		}

		[Test]
		public void Devices_SettingsWhileConnectedAreSavedAndUsed()
		{
			string root = Path.GetFullPath(Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../.."));
			// Loads the plug-ins only while the Devices menu is empty, so they are not added
			// twice.
			if (Field<ToolStripMenuItem>(Main, "_menuDevices").DropDownItems.Count == 0)
				Main.AddDevicePlugins(Path.Combine(root, "out", "EDGE", "Plugins", "Devices"));
			MessageBoxHelper.Answer = (text, buttons) => { Messages.Add(text); return DialogResult.OK; };
			Process device = Process.Start(new ProcessStartInfo("python3", "\"" + Path.Combine(root, "stubs", "Devices", "device.py") + "\" --eol \"\"") { UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true });
			try
			{
				string port = device.StandardOutput.ReadLine();
				// The scanner connects in single mode, then switches to mapping settings while
				// still connected; the scan is expected to follow the new settings.
				ScannerSettings(port, "single", "");
				Scanner("Connected").PerformClick();
				ScannerSettings(port, "multiMapping", "WaterLevel_v1|sys_loc_code|1|False,WaterLevel_v1|water_level_depth|2|False");
				device.StandardInput.WriteLine("MW-1|4.5");
				device.StandardInput.Flush();
				Stopwatch watch = Stopwatch.StartNew();
				// Polls for up to 30 s with no sleep between checks.
				while (!Equals(Rows(Table("WaterLevel_v1"), "sys_loc_code = 'MW-1'").Single()["water_level_depth"], "4.5") && watch.Elapsed.TotalSeconds < 30)
					Application.DoEvents();
				Scanner("Connected").PerformClick();
			}
			finally
			{
				// Runs even when the test fails, so the answer hook is cleared and the script
				// process is stopped.
				MessageBoxHelper.Answer = null;
				device.Kill();
			}
			Assert.That(Messages, Is.Empty);
			Assert.That(Rows(Table("WaterLevel_v1"), "sys_loc_code = 'MW-1'").Single()["water_level_depth"], Is.EqualTo("4.5"));
		}
	}
}
