// Stand-in for the host's main window (SyreRa.EDGE.Forms.Main): the entries that reach the format's own calls of a
// data-logger file import (the handler's Open, by logger table), of the tabs' snapshots (IFormSnapshot) as PDF files and
// of a tab that receives rows sent from another tab's grid (IReceiverDataRow).
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using SyreRa.EDGE.Data;
using SyreRa.EDGE.Extra.Helpers;
using SyreRa.EDP;

namespace SyreRa.EDGE.Forms
{
	public partial class Main
	{
		/// <summary>The logger tables the format handler's Open routes a file to (by its extension).</summary>
		private static readonly string[] LoggerTables =
		{
			"YSI_556", "YSI_ProPlus", "YSI_6600V2", "YSI_6920", "YSI_EXO1", "Hydrolab_MS5", "Horiba_U", "In-Situ_SmarTroll", "In-Situ_Level500",
			"In-Situ_LevelTroll", "In-Situ_Troll9500", "Solinst_GoldLevel", "Solinst_Barologger", "QED_MP20", "Landtec_GEM2000_GA2000", "RST", "Geokon_4500",
			"TOA5", "Generic_Field_Results", "Live_Logger_Data"
		};

		partial void AddImportSnapshotAndSendEntries(ToolStripMenuItem file, ToolStripMenuItem tools)
		{
			ToolStripMenuItem import = new ToolStripMenuItem("&Import Logger File");
			foreach (string table in LoggerTables)
				import.DropDownItems.Add(table + "...", null, (s, e) => Ask(new OpenFileDialog { Filter = "Logger files (*.csv;*.xle;*.txt;*.dat;*.xls;*.xlsx)|*.csv;*.xle;*.txt;*.dat;*.xls;*.xlsx|All files|*.*" }, f => ImportLoggerFile(f, table)));
			file.DropDownItems.Insert(file.DropDownItems.Count - 1, import);
			file.DropDownItems.Insert(file.DropDownItems.Count - 1, new ToolStripMenuItem("Save Snaps&hots as PDF...", null, (s, e) =>
			{
				using (FolderBrowserDialog dialog = new FolderBrowserDialog { Description = "Folder for the snapshots of the selected locations" })
					if (dialog.ShowDialog(this) == DialogResult.OK)
						SaveSnapshots(dialog.SelectedPath);
			}));
			ToolStripMenuItem send = new ToolStripMenuItem("Send Selected &Rows To");
			send.DropDownItems.Add(new ToolStripMenuItem());
			send.DropDownOpening += (s, e) =>
			{
				send.DropDownItems.Clear();
				foreach (ITabForm tab in Tabs.Where(t => t is IReceiverDataRow && t != GetSelectedITabForm()))
					send.DropDownItems.Add(_pages[tab].Text, null, (s2, e2) => SendSelectedRows(tab));
			};
			tools.DropDownItems.Add(send);
		}

		/// <summary>Loads a logger file into the open EDD through the format handler's Open for the logger table, then refreshes the tabs.</summary>
		public void ImportLoggerFile(string file, string table)
		{
			if (_format == null)
				return;
			EddFormatDefinition edd = _format.Edd;
			edd.CustomHandler.Open(file, ref edd, table);
			EventArgsEdd args = new EventArgsEdd { Edd = edd, Rvf = edd.package };
			foreach (ITabForm tab in Tabs)
				tab.Handler_AfterEddOpen(this, args);
		}

		/// <summary>
		/// Writes each snapshot the tabs give for the selected locations into the folder, as a PDF file named after its key;
		/// a tab draws itself only while it is shown, so each is shown in turn.
		/// </summary>
		public void SaveSnapshots(string folder)
		{
			TabPage selected = _tabControl.SelectedTab;
			foreach (ITabForm tab in Tabs.Where(t => t is IFormSnapshot))
			{
				_tabControl.SelectedTab = _pages[tab];
				foreach (DataRow location in _locationChooser.GetSelectedLocations())
					foreach (TagMemoryStream stream in ((IFormSnapshot)tab).GetStreamsToPrint(location))
						File.WriteAllBytes(Path.Combine(folder, stream.Tag), stream.ToArray());
			}
			_tabControl.SelectedTab = selected;
		}

		/// <summary>
		/// Sends the EDD rows selected in the selected tab's grid to a tab that receives rows: asked first (CanReceiveRows), a
		/// tab that takes them is shown; its ReceiveRows adds them, or answers a refused sender with its message.
		/// </summary>
		public bool SendSelectedRows(ITabForm receiver)
		{
			object sender = GetSelectedITabForm();
			List<DataRow> rows = SelectedRows(((ITabForm)sender).Form);
			IReceiverDataRow target = (IReceiverDataRow)receiver;
			if (Convert.ToBoolean(target.CanReceiveRows(ref sender, ref rows)))
				_tabControl.SelectedTab = _pages[receiver];
			return target.ReceiveRows(ref sender, ref rows);
		}

		/// <summary>The EDD rows selected in the form's grid (with a proxy) that has the focus, else in its first grid that has a selection.</summary>
		private static List<DataRow> SelectedRows(Control form)
		{
			List<UltraGrid> grids = Helpers.ControlHelper.GetControls(form).OfType<UltraGrid>().Where(g => DataTableProxyMulti.OfGrid(g) != null).ToList();
			UltraGrid grid = grids.FirstOrDefault(g => g.ContainsFocus) ?? grids.FirstOrDefault(g => g.Selected.Rows.Any());
			return grid == null ? new List<DataRow>() : DataTableProxyMulti.OfGrid(grid).GetSelectedRowsEdd();
		}
	}
}
