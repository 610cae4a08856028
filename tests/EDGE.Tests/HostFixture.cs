/*
 * Prepares each test on the host's main window. A new temp folder receives the EDD text below, the
 * shipped EDGE format is opened with that EDD, and message answers are recorded instead of shown.
 * TearDown closes the EDD and deletes the folder. The helpers find tabs, controls, private fields
 * and EDD tables, and drive a grid through the DataGridView it holds, calling Application.DoEvents
 * after each step so that the window's handlers run before a test asserts.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using NUnit.Framework;
using SyreRa.EDGE.Forms;

namespace EDGE.Tests
{
	/// <summary>The host's main window on the 002 format and an EDD the test writes.</summary>
	[Apartment(ApartmentState.STA)]
	public abstract class HostFixture
	{
		/// <summary>
		/// Baseline data: tasks T2 and T1 in that order; MW-1 with total depth 30, a well and a
		/// screen from 20 to 30; MW-2 with no well; S1 at MW-1 with a purge row, a bottle row and a
		/// pH result; S2 at MW-2 with none; one water level at MW-1.
		/// </summary>
		protected const string EDD = @"<?xml version=""1.0"" standalone=""yes""?>
<EDGE>
  <Task_v1><task_code>T2</task_code><task_desc>Annual</task_desc></Task_v1>
  <Task_v1><task_code>T1</task_code><task_desc>Quarterly</task_desc></Task_v1>
  <Location_v1><sys_loc_code>MW-1</sys_loc_code><loc_name>Well one</loc_name><total_depth>30</total_depth></Location_v1>
  <Location_v1><sys_loc_code>MW-2</sys_loc_code><loc_name>Well two</loc_name></Location_v1>
  <FieldSample_v1><sys_loc_code>MW-1</sys_loc_code><sys_sample_code>S1</sys_sample_code><task_code>T1</task_code></FieldSample_v1>
  <FieldSample_v1><sys_loc_code>MW-2</sys_loc_code><sys_sample_code>S2</sys_sample_code><task_code>T2</task_code></FieldSample_v1>
  <WaterLevel_Purge><sys_loc_code>MW-1</sys_loc_code><sys_sample_code>S1</sys_sample_code><task_code>T1</task_code></WaterLevel_Purge>
  <WaterLevel_v1><sys_loc_code>MW-1</sys_loc_code><water_level_depth>12.5</water_level_depth></WaterLevel_v1>
  <ContractMagSPM_Bottles><sys_loc_code>MW-1</sys_loc_code><sys_sample_code>S1</sys_sample_code></ContractMagSPM_Bottles>
  <FieldResults_v1><sys_loc_code>MW-1</sys_loc_code><sys_sample_code>S1</sys_sample_code><cas_rn>PH</cas_rn><result_value>7.1</result_value></FieldResults_v1>
  <Well_v1><sys_loc_code>MW-1</sys_loc_code></Well_v1>
  <WellConstruction_v1><sys_loc_code>MW-1</sys_loc_code><segment_type>SCREEN</segment_type><start_depth>20</start_depth><end_depth>30</end_depth></WellConstruction_v1>
  <LocationParameter_v1><sys_loc_code>MW-1</sys_loc_code><parameter_code>CASING_COND</parameter_code><activity_type>INSPECT</activity_type></LocationParameter_v1>
</EDGE>";

		protected Main Main;
		protected string Dir;
		/// <summary>
		/// Holds the texts of the message answers and of the modal forms that AnswerMessageBoxes
		/// closes.
		/// </summary>
		protected readonly List<string> Messages = new List<string>();

		[SetUp]
		public void OpenFormatAndEdd()
		{
			Dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
			Directory.CreateDirectory(Dir);
			File.WriteAllText(Path.Combine(Dir, "edd.xml"), EDD);
			// A settings.xml beside the test binaries is removed before the format opens;
			// File.Delete raises no error when the file is absent.
			File.Delete(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "settings.xml"));
			// Each message is recorded and answered OK, so none waits for a user.
			SyreRa.Common.Message.Answer = (text, buttons) => { Messages.Add(text); return DialogResult.OK; };
			Main = Main.GetInstance();
			Main.Show();
			Main.OpenFormat(Path.Combine(TestContext.CurrentContext.TestDirectory, "Formats", "EDGE", "EDGE.xsd"));
			Main.OpenEdd(Path.Combine(Dir, "edd.xml"));
			Application.DoEvents();
		}

		[TearDown]
		public void CloseEdd()
		{
			Main.CloseEdd();
			Directory.Delete(Dir, true);
		}

		/// <summary>
		/// Single throws unless exactly one tab has the name.
		/// </summary>
		protected ITabForm Tab(string name) => Main.GetTabs().Single(t => t.Name == name);

		/// <summary>Selects a tab as the user does and lets it draw.</summary>
		protected T Show<T>(string name) where T : class
		{
			Main.ShowTab(name);
			Application.DoEvents();
			return (T)Tab(name);
		}

		protected static T Find<T>(Control parent, string name) where T : Control => (T)parent.Controls.Find(name, true).Single();

		/// <summary>
		/// Reads a public or non-public instance field declared on the owner's runtime type;
		/// private fields of its base classes are not found.
		/// </summary>
		protected static T Field<T>(object owner, string name) => (T)owner.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(owner);

		protected DataTable Table(string name) => Main.GetFormat().Edd.Tables[name];

		/// <summary>
		/// The filter uses DataTable.Select syntax, e.g. sys_loc_code = 'MW-2'.
		/// </summary>
		protected static DataRow[] Rows(DataTable table, string filter) => table.Select(filter);

		protected void SelectLocations(params string[] codes)
		{
			Main.GetLocationChooser().SelectLocations(codes);
			Application.DoEvents();
		}

		/// <summary>Types a value into a grid cell as the user does (the cell is entered, then its value changes).</summary>
		protected static void Edit(UltraGrid grid, Func<UltraGridRow, bool> row, string columnKey, object value)
		{
			Application.DoEvents();
			// Relies on the grid holding one DataGridView whose rows and columns carry their
			// UltraGridRow and UltraGridColumn in Tag.
			DataGridView view = grid.Controls.OfType<DataGridView>().Single();
			DataGridViewRow viewRow = view.Rows.Cast<DataGridViewRow>().First(r => row((UltraGridRow)r.Tag));
			DataGridViewColumn column = view.Columns.Cast<DataGridViewColumn>().First(c => ((UltraGridColumn)c.Tag).Key == columnKey);
			// Entering the cell before setting its value gives the handlers the same order of
			// events as typing does.
			view.CurrentCell = view[column.Index, viewRow.Index];
			view[column.Index, viewRow.Index].Value = value;
			Application.DoEvents();
		}

		/// <summary>Selects the grid rows the user clicks on.</summary>
		protected static void Select(UltraGrid grid, Func<UltraGridRow, bool> row)
		{
			Application.DoEvents();
			DataGridView view = grid.Controls.OfType<DataGridView>().Single();
			// Clearing first leaves only the matching rows selected; each match is made current at
			// its first visible cell, because a hidden cell cannot be current, so the last match
			// ends up current.
			view.ClearSelection();
			foreach (DataGridViewRow viewRow in view.Rows.Cast<DataGridViewRow>().Where(r => row((UltraGridRow)r.Tag)))
			{
				view.CurrentCell = viewRow.Cells.Cast<DataGridViewCell>().First(c => c.Visible);
				viewRow.Selected = true;
			}
			Application.DoEvents();
		}

		/// <summary>Answers the message boxes the tab shows directly (OK) while the action runs.</summary>
		protected void AnswerMessageBoxes(Action action)
		{
			using (System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 100 })
			{
				// The Windows Forms timer ticks on the UI thread, so it keeps firing while action
				// waits in a modal loop; each tick records every modal form other than Main and
				// sets its DialogResult to OK, which closes it. ToList copies the forms before any
				// of them closes.
				timer.Tick += (s, e) =>
				{
					foreach (Form form in Application.OpenForms.Cast<Form>().Where(f => f.Modal && f != Main).ToList())
					{
						Messages.Add(string.Join(" ", form.Controls.Cast<Control>().Select(c => c.Text)));
						form.DialogResult = DialogResult.OK;
					}
				};
				timer.Start();
				action();
			}
		}
	}
}
