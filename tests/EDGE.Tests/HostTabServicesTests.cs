/*
 * Checks services the host gives its tabs: handler errors marked on grid cells, logger file
 * import, file attach through a grid button, well diagram snapshots, and rows sent between tabs.
 * The logger import runs the static ImportInTheHost in a new AppDomain named EDGE. The folder goes
 * in and the result comes back as domain data, and the domain is then unloaded. The other tests
 * use the main window that HostFixture opens. The file attach test answers the host's file dialog
 * from a timer, reading private dialog fields through reflection.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Xml.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using NUnit.Framework;
using SyreRa.EDGE.Forms;
using SyreRa.EDGE.GenericForms.Forms;

namespace EDGE.Tests
{
	/// <summary>What the host does for its tabs: handler errors on the grid, logger import, file attach, snapshots, rows sent between tabs.</summary>
	[TestFixture]
	public class HostTabServicesTests : HostFixture
	{
		private static string Key(string table, string column) => "master|" + table + "|" + column;

		[Test]
		public void HandlerError_FieldDuplicateWithoutParent_ShownOnTheGridCell()
		{
			Form tab = Show<Form>("TabFieldSamples");
			UltraGrid samples = Find<UltraGrid>(tab, "gridSamples");
			Func<UltraGridRow, bool> s1 = r => r.Cells[Key("FieldSample_v1", "sys_sample_code")].Text == "S1";
			// Setting S1's type to FD without a parent sample must put ParentSampleCodeIsNull on
			// the parent_sample_code column of the data row and on that grid cell, not on the
			// edited cell.
			Edit(samples, s1, Key("FieldSample_v1", "sample_type_code"), "FD");

			Assert.That(Rows(Table("FieldSample_v1"), "sys_sample_code = 'S1'").Single().GetColumnError("parent_sample_code"), Is.EqualTo("ParentSampleCodeIsNull"));
			DataGridView view = samples.Controls.OfType<DataGridView>().Single();
			DataGridViewRow row = view.Rows.Cast<DataGridViewRow>().First(r => s1((UltraGridRow)r.Tag));
			Assert.That(row.Cells[Key("FieldSample_v1", "parent_sample_code")].ErrorText, Is.EqualTo("ParentSampleCodeIsNull"));
			Assert.That(row.Cells[Key("FieldSample_v1", "sample_type_code")].ErrorText, Is.Empty);
		}

		[Test]
		public void LoggerImport_YsiSolinstToa5Files_RowsInTheirTablesTabAndSavedEdd()
		{
			// YSI file: a model line, a header line, then two readings at MW-1 whose temperature
			// and pH come back as field1 and field2.
			File.WriteAllText(Path.Combine(Dir, "ysi.csv"), "Model,YSI 556 MPS\nTIMESTAMP,SITE,Temp (C),pH (pH)\n01/02/2020 10:00:00,MW-1,12.3,7.1\n01/02/2020 10:05:00,MW-1,12.4,7.2\n");
			// Solinst file at MW-2 with LEVEL and TEMPERATURE channels and two logs; the saved
			// rows hold 1.23 and 1.25 as logged, without the 0.5 offset added.
			File.WriteAllText(Path.Combine(Dir, "level.xle"), "<?xml version=\"1.0\" encoding=\"windows-1250\"?><Body_xle><Instrument_info><Serial_number>1012345</Serial_number></Instrument_info>"
				+ "<Instrument_info_data_header><Location>MW-2</Location></Instrument_info_data_header>"
				+ "<Ch1_data_header><Identification>LEVEL</Identification><Unit>m</Unit><Parameters><Offset Val=\"0.5\" Unit=\"m\"></Offset></Parameters></Ch1_data_header>"
				+ "<Ch2_data_header><Identification>TEMPERATURE</Identification><Unit>Deg C</Unit></Ch2_data_header>"
				+ "<Data><Log id=\"1\"><Date>2020/01/02</Date><Time>10:00:00</Time><ch1>1.23</ch1><ch2>10.5</ch2></Log><Log id=\"2\"><Date>2020/01/02</Date><Time>10:15:00</Time><ch1>1.25</ch1><ch2>10.4</ch2></Log></Data></Body_xle>");
			// TOA5 file: a station line, field names, units and a processing line, then two
			// records; the saved Live_Logger_Data rows hold the timestamp, BattV and PTemp_C but
			// not RECORD.
			File.WriteAllText(Path.Combine(Dir, "station.dat"), "\"TOA5\",\"STN-1\",\"CR1000\",\"1234\"\n\"TIMESTAMP\",\"RECORD\",\"BattV\",\"PTemp_C\"\n\"TS\",\"RN\",\"Volts\",\"Deg C\"\n\"\",\"\",\"Smp\",\"Smp\"\n"
				+ "\"2020-01-02 10:00:00\",1,12.5,21.3\n\"2020-01-02 10:15:00\",2,12.4,21.5\n");
			// The handler imports logger files only in the host program, whose domain name starts with "EDGE".
			AppDomain domain = AppDomain.CreateDomain("EDGE", null, AppDomain.CurrentDomain.SetupInformation);
			domain.SetData("dir", Dir);
			domain.DoCallBack(ImportInTheHost);
			string shown = (string)domain.GetData("shown");
			AppDomain.Unload(domain);

			// shown joins the YSI grid rows with |, then adds each logger tab with its count of
			// non-comment rows.
			Assert.That(shown, Is.EqualTo("MW-1 12.3 7.1|MW-1 12.4 7.2 Solinst_GoldLevel:2 Live_Logger_Data:2"));
			XElement saved = XElement.Load(Path.Combine(Dir, "imported.xml"));
			// A saved row counts as a comment and is skipped when its first element starts with #;
			// the others join their values with spaces.
			Func<string, string[]> rows = table => saved.Elements(table).Where(e => !((string)e.Elements().First()).StartsWith("#")).Select(e => string.Join(" ", e.Elements().Select(v => v.Value))).ToArray();
			Assert.That(rows("field_logger_data").Length, Is.EqualTo(2));
			Assert.That(rows("Solinst_GoldLevel"), Is.EqualTo(new[] { "2020/01/02 10:00:00 1.23 10.5", "2020/01/02 10:15:00 1.25 10.4" }));
			Assert.That(rows("Live_Logger_Data"), Is.EqualTo(new[] { "2020-01-02 10:00:00 12.5 21.3", "2020-01-02 10:15:00 12.4 21.5" }));
		}

		[Test]
		public void FileAttach_FileCellButtonOnLocationFiles_FillsTheFileRowSavedInTheEdd()
		{
			string file = Path.Combine(Dir, "report.txt");
			File.WriteAllText(file, "well report");
			// The EDD has no Files_v1 row, so this one for MW-1 is the only one.
			DataRow fileRow = Table("Files_v1").NewRow();
			fileRow["sys_loc_code"] = "MW-1";
			Table("Files_v1").Rows.Add(fileRow);
			TabGenericProxyMulti tab = Show<TabGenericProxyMulti>("Location Files");
			DataGridView view = tab.Grid.Controls.OfType<DataGridView>().Single();
			DataGridViewColumn column = view.Columns[Key("Files_v1", "file_name")];
			Assert.That(column, Is.InstanceOf<DataGridViewButtonColumn>());

			// The user clicks the cell's button; in the handler's file dialog, goes to the file's folder, types its name and
			// presses Open (a message box of the dialog is kept and closed).
			List<string> boxes = new List<string>();
			// ticks counts the ticks on which the file dialog is open: the first changes its
			// folder to Dir, the fifth types the file name and clicks Open, and the ticks in
			// between leave it alone.
			int ticks = 0;
			using (System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 100 })
			{
				timer.Tick += (s, e) =>
				{
					// A message box is found by type name, its text is kept from a private field,
					// and it is closed.
					Form box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == "MessageBoxForm");
					if (box != null)
					{
						boxes.Add((string)box.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(box));
						box.Close();
					}
					Form dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().DeclaringType == typeof(CommonDialog));
					if (dialog == null)
						return;
					// The dialog's form holds the FileDialog in its owner field; part reads
					// private fields of that FileDialog.
					object owner = dialog.GetType().GetField("owner", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(dialog);
					Func<string, object> part = name => typeof(FileDialog).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);
					if (++ticks == 1)
						part("mwfFileView").GetType().GetMethod("ChangeDirectory", new[] { typeof(object), typeof(string) }).Invoke(part("mwfFileView"), new object[] { null, Dir });
					else if (ticks == 5)
					{
						((ComboBox)part("fileNameComboBox")).Text = Path.GetFileName(file);
						// BeginInvoke queues the click, so the tick handler returns before the
						// dialog closes.
						dialog.BeginInvoke((Action)((Button)part("openSaveButton")).PerformClick);
					}
				};
				timer.Start();
				// Raises CellContentClick on row 0 as a button click does; the call runs the
				// handler's modal dialog, and the timer drives that dialog to its end.
				typeof(DataGridView).GetMethod("OnCellContentClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(view, new object[] { new DataGridViewCellEventArgs(column.Index, 0) });
			}
			Application.DoEvents();

			Assert.That(boxes, Is.Empty);
			// content is the Base64 of the UTF-16 bytes of edp.file:: followed by the full path,
			// not of the file's text; file_type is TEXT for report.txt.
			Assert.That(new[] { fileRow["file_name"], fileRow["file_type"], fileRow["content"] }, Is.EqualTo(new object[] { "report.txt", "TEXT", Convert.ToBase64String(Encoding.Unicode.GetBytes("edp.file::" + file)) }));
			Assert.That(fileRow["file_date"], Is.EqualTo(File.GetCreationTime(file)));
			StringAssert.StartsWith("1-", (string)fileRow["EDGE_rowID"]);
			Assert.That(view.Rows[0].Cells[column.Index].Value, Is.EqualTo("report.txt"));
			// The saved EDD must carry the same four values and a file_date for the row.
			Main.SaveEdd(Path.Combine(Dir, "saved.xml"));
			XElement saved = XElement.Load(Path.Combine(Dir, "saved.xml")).Element("Files_v1");
			Assert.That(new[] { "file_name", "file_type", "content", "EDGE_rowID" }.Select(c => (string)saved.Element(c)), Is.EqualTo(new[] { fileRow["file_name"], fileRow["file_type"], fileRow["content"], fileRow["EDGE_rowID"] }));
			Assert.That(saved.Element("file_date"), Is.Not.Null);
		}

		[Test]
		public void Snapshots_TwoSelectedWells_TwoPdfFilesOfTheWellDiagram()
		{
			// MW-2 gets a Well_v1 row so that both selected locations have a well.
			DataRow well = Table("Well_v1").NewRow();
			well["sys_loc_code"] = "MW-2";
			Table("Well_v1").Rows.Add(well);
			Show<Form>("TabFieldSamples");
			SelectLocations("MW-1", "MW-2");
			string folder = Directory.CreateDirectory(Path.Combine(Dir, "snapshots")).FullName;
			Main.SaveSnapshots(folder);

			Assert.That(Directory.GetFiles(folder).Select(Path.GetFileName), Is.EquivalentTo(new[] { "TabWellConstruction_MW-1.pdf", "TabWellConstruction_MW-2.pdf" }));
			// Code page 28591 maps each byte to one character, so the raw PDF bytes can be
			// searched as text.
			string[] pdfs = Directory.GetFiles(folder).OrderBy(f => f).Select(f => Encoding.GetEncoding(28591).GetString(File.ReadAllBytes(f))).ToArray();
			Assert.That(pdfs, Has.All.StartWith("%PDF").And.All.Contains("/Subtype/Image"));
			// Each holds its own well's page (drawn while the tab is shown), so the images differ.
			string[] images = pdfs.Select(p => p.Substring(p.IndexOf("/Subtype/Image"))).Select(p => p.Substring(p.IndexOf("stream"), p.IndexOf("endstream") - p.IndexOf("stream"))).ToArray();
			// The compared text runs from the stream keyword to endstream of the first image
			// object in each file.
			Assert.That(images[0], Is.Not.EqualTo(images[1]));
		}

		[Test]
		public void SendRows_TwoSelectedSamplesToWaterLevel_TwoRows_AnotherSenderRefusedWithTheTabsMessage()
		{
			Form samples = Show<Form>("TabFieldSamples");
			UltraGrid grid = Find<UltraGrid>(samples, "gridSamples");
			Select(grid, r => r.Cells[Key("FieldSample_v1", "sys_sample_code")].Text == "S1");
			// S2 is added to the selection on its UltraGridRow, and the inner view is given focus
			// before the send.
			grid.Rows.Single(r => r.Cells[Key("FieldSample_v1", "sys_sample_code")].Text == "S2").Selected = true;
			grid.Controls.OfType<DataGridView>().Single().Focus();
			Application.DoEvents();
			Assert.That(Main.SendSelectedRows(Tab("TabActivitySPM_WaterLevel")), Is.True);
			Assert.That(Rows(Table("WaterLevel_v1"), "sys_sample_code IS NOT NULL").Select(r => r["sys_loc_code"] + " " + r["sys_sample_code"]), Is.EquivalentTo(new[] { "MW-1 S1", "MW-2 S2" }));
			Assert.That(Main.GetSelectedITabForm(), Is.SameAs(Tab("TabActivitySPM_WaterLevel")));
			Assert.That(Messages, Is.Empty);

			Show<Form>("TabInspection");
			// From TabInspection the send is refused with one message and the selection stays
			// there; WaterLevel_v1 keeps 3 rows, its EDD row plus the 2 sent.
			Assert.That(Main.SendSelectedRows(Tab("TabActivitySPM_WaterLevel")), Is.False);
			Assert.That(Messages, Has.Count.EqualTo(1));
			Assert.That(Main.GetSelectedITabForm(), Is.SameAs(Tab("TabInspection")));
			Assert.That(Table("WaterLevel_v1").Rows.Count, Is.EqualTo(3));
		}

		// In the host's domain: the format and a new EDD, each file imported as its logger table, the YSI rows as the
		// field_logger_data tab shows them, the other loggers' data rows in their tabs, the EDD saved.
		private static void ImportInTheHost()
		{
			string dir = (string)AppDomain.CurrentDomain.GetData("dir");
			Main main = Main.GetInstance();
			main.Show();
			main.OpenFormat(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Formats", "EDGE", "EDGE.xsd"));
			main.NewEdd();
			// Each file is imported under its logger name; the TOA5 data is read back from the
			// Live_Logger_Data tab.
			main.ImportLoggerFile(Path.Combine(dir, "ysi.csv"), "YSI_556");
			main.ImportLoggerFile(Path.Combine(dir, "level.xle"), "Solinst_GoldLevel");
			main.ImportLoggerFile(Path.Combine(dir, "station.dat"), "TOA5");
			main.ShowTab("field_logger_data");
			Application.DoEvents();
			FieldLoggerDataForm tab = (FieldLoggerDataForm)main.GetTabs().Single(t => t.Name == "field_logger_data");
			string shown = string.Join("|", tab.Grid.Rows.Select(r => r.Cells[Key("field_logger_data", "sys_loc_code")].Text + " " + r.Cells[Key("field_logger_data", "field1")].Text + " " + r.Cells[Key("field_logger_data", "field2")].Text));
			foreach (string logger in new[] { "Solinst_GoldLevel", "Live_Logger_Data" })
			{
				main.ShowTab(logger);
				Application.DoEvents();
				shown += " " + logger + ":" + ((TabGenericProxyMulti)main.GetTabs().Single(t => t.Name == logger)).Grid.Rows.Count(r => !r.Cells[0].Text.StartsWith("#"));
			}
			AppDomain.CurrentDomain.SetData("shown", shown);
			// The EDD is saved to the shared folder before the window closes, and the test reads
			// it after the domain is unloaded.
			main.SaveEdd(Path.Combine(dir, "imported.xml"));
			main.Close();
		}
	}
}
