/*
 * Tests the extras' helpers one by one. They cover the time editor's parsing of typed digits,
 * reading and reordering enumerations in an included enum schema, and choosing the latest dated
 * row. They also cover the list join and split extensions, the folder monitor's file list and
 * events, grid height sizing, and the round trip of grid filters through text. Grids are built
 * unparented over small tables, and temp folders are created and deleted inside each test.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using System.Xml.Schema;
using EDGE.Extra.Controls;
using Infragistics.Win.UltraWinGrid;
using NUnit.Framework;
using SyreRa.EDGE.Extra.Helpers;
using SyreRa.EDP;

namespace SyreRa.EDGE.Extra.Tests
{
	[TestFixture]
	public class HelperTests
	{
		/// <summary>
		/// Digits typed as H, HMM or HHMM become HH:mm, e.g. 930 gives 09:30. Text that does not
		/// form a valid time, such as 25, 975 or 9.30, reads as 00:00.
		/// </summary>
		[TestCase("930", "09:30", 9, 30)]
		[TestCase("7", "07:00", 7, 0)]
		[TestCase("1415", "14:15", 14, 15)]
		[TestCase("25", "00:00", 0, 0)]
		[TestCase("975", "00:00", 0, 0)]
		[TestCase("9.30", "00:00", 0, 0)]
		public void TimeControlReadsTypedDigits(string typed, string text, int hour, int minute)
		{
			var control = new TimeControl();
			Control editor = (Control)typeof(TimeControl).GetField("ultraTextEditor1", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(control);
			editor.Text = typed;
			// OnLeave is protected, so it is invoked by reflection to raise Leave as though focus
			// had left the editor; the test reads the control straight afterwards.
			typeof(Control).GetMethod("OnLeave", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(editor, new object[] { EventArgs.Empty });

			Assert.AreEqual(text, control.Text);
			Assert.AreEqual(new TimeSpan(hour, minute, 0), control.DateTime.TimeOfDay);
		}

		[Test]
		public void EnumSettingsReadsAndReordersEnumFile()
		{
			string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
			Directory.CreateDirectory(dir);
			const string xs = "<xs:schema xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">";
			File.WriteAllText(Path.Combine(dir, "fmt.xsd"), xs + "<xs:include schemaLocation=\"fmt-Enum.xsd\"/></xs:schema>");
			// coc_groups has a blank value between A and B, and the expected list A, B shows
			// blanks are dropped.
			File.WriteAllText(Path.Combine(dir, "fmt-Enum.xsd"), xs
				+ "<xs:simpleType name=\"coc_groups\"><xs:restriction base=\"xs:string\"><xs:enumeration value=\"A\"/><xs:enumeration value=\" \"/><xs:enumeration value=\"B\"/></xs:restriction></xs:simpleType>"
				+ "<xs:simpleType name=\"drill_map\"><xs:restriction base=\"xs:string\"><xs:enumeration value=\"X\"/><xs:enumeration value=\"Y\"/><xs:enumeration value=\"Z\"/></xs:restriction></xs:simpleType></xs:schema>");
			var format = new SyreRa.EDGE.Format { Edd = new EddFormatDefinition { Schema = Load(Path.Combine(dir, "fmt.xsd")) } };

			CollectionAssert.AreEqual(new[] { "A", "B" }, EnumSettingsHelper.GetCOCGroups(format.Edd));
			CollectionAssert.IsEmpty(EnumSettingsHelper.GetCOCMembers(format.Edd));
			// The lookup uses DRILL_MAP for a type declared as drill_map, so the name match
			// ignores case.
			Assert.AreEqual("X", EnumSettingsHelper.GetTopValue(format.Edd, "DRILL_MAP"));
			Assert.IsNull(EnumSettingsHelper.GetEnumValueList(format, "missing"));
			EnumSettingsHelper.MoveEnumValueToTop(format, "drill_map", "Z");
			CollectionAssert.AreEqual(new[] { "Z", "X", "Y" }, EnumSettingsHelper.GetEnumValueList(format, "drill_map"));
			// Reloading from disk still gives Z, X, Y, so the move was written to fmt-Enum.xsd and
			// not only kept in memory.
			format.Edd.Schema = Load(Path.Combine(dir, "fmt.xsd"));
			CollectionAssert.AreEqual(new[] { "Z", "X", "Y" }, EnumSettingsHelper.GetEnumValueList(format, "drill_map"));
			Directory.Delete(dir, true);
		}

		/// <summary>
		/// Compiling the set resolves the include, so the enum file's types are reachable from the
		/// returned schema.
		/// </summary>
		private static XmlSchema Load(string file)
		{
			var set = new XmlSchemaSet();
			XmlSchema schema = set.Add(null, file);
			set.Compile();
			return schema;
		}

		[Test]
		public void ReturnLatestRecordTakesLatestDateAndLaterRowOnTies()
		{
			var table = new DataTable();
			table.Columns.Add("sys_loc_code");
			table.Columns.Add("sample_date");
			table.Rows.Add("W1", "bad");
			table.Rows.Add("W1", "2020-01-01");
			DataRow tie1 = table.Rows.Add("W1", "2021-05-01");
			DataRow w2 = table.Rows.Add("W2", "2022-01-01");
			DataRow tie2 = table.Rows.Add("W1", "2021-05-01");
			table.Rows.Add("W1", "");

			// For W1 the latest date, 2021-05-01, is held by two rows, and the one added later
			// wins. The rows with "bad" and empty dates are passed over without throwing.
			Assert.AreSame(tie2, EDPHelper.ReturnLatestRecord(table, "sample_date", "W1"));
			// With no location given, W2's 2022-01-01 is the latest overall.
			Assert.AreSame(w2, EDPHelper.ReturnLatestRecord(table, "sample_date"));
			Assert.IsNull(EDPHelper.ReturnLatestRecord(table, "sample_date", "W3"));
		}

		[Test]
		public void ListHelpersJoinAndSplitWithoutEscaping()
		{
			// ToSVString drops empty entries ("", a, b gives a|b) and returns "" for a null list.
			// The split helpers keep empty fields unless RemoveEmptyEntries is passed. No quoting
			// or escaping is done either way.
			Assert.AreEqual("a,b", new List<string> { "a", "b" }.ToCSVString());
			Assert.AreEqual("a|b", new List<string> { "", "a", "b" }.ToSVString("|"));
			Assert.AreEqual("", ((List<string>)null).ToSVString("|"));
			CollectionAssert.AreEqual(new[] { "a", "", "b" }, "a,,b".CreatCSVList());
			CollectionAssert.AreEqual(new[] { "a", "", "b" }, "a||b".CreatSVList('|'));
			CollectionAssert.AreEqual(new[] { "a", "b" }, "a||b".CreatSVList('|', StringSplitOptions.RemoveEmptyEntries));
		}

		[Test]
		public void MonitorFolderReportsNewFileOnce()
		{
			string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
			Directory.CreateDirectory(dir);
			var monitor = new MonitorFolder(dir);
			var totals = new List<int>();
			var raised = new ManualResetEvent(false);
			// The handler may run off the test thread, so totals is locked and a wait handle
			// signals the first event.
			monitor.FolderUpdate += (s, e) => { lock (totals) totals.Add(e.FileTotal); raised.Set(); };

			string file = Path.Combine(dir, "new.csv");
			File.WriteAllText(file, "x");
			Assert.IsTrue(raised.WaitOne(10000));
			// Appending changes the same file again; afterwards its path must still be listed
			// exactly once.
			File.AppendAllText(file, "y");
			// Allows time for any events the append causes before the list is read.
			Thread.Sleep(1000);

			List<string> paths = monitor.ReturnFilePaths();
			Assert.AreEqual(1, paths.FindAll(p => p == file).Count);
			// The last FileTotal reported equals the number of paths listed.
			lock (totals) Assert.AreEqual(paths.Count, totals[totals.Count - 1]);
			monitor.Reset();
			CollectionAssert.IsEmpty(monitor.ReturnFilePaths());
			Directory.Delete(dir, true);
		}

		[Test]
		public void MonitorFolderListCanBeReadWhileFilesArrive()
		{
			string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
			Directory.CreateDirectory(dir);
			var monitor = new MonitorFolder(dir);
			var raised = new AutoResetEvent(false);
			monitor.FolderUpdate += (s, e) => raised.Set();
			File.WriteAllText(Path.Combine(dir, "a.csv"), "x");
			Assert.IsTrue(raised.WaitOne(10000));

			// Writing a new file while the returned list is being enumerated must not throw, so
			// ReturnFilePaths has to return a list that arrivals do not change.
			Assert.DoesNotThrow(() => { foreach (string path in monitor.ReturnFilePaths()) { File.WriteAllText(Path.Combine(dir, "b.csv"), "y"); raised.WaitOne(10000); } });
			Directory.Delete(dir, true);
		}

		/// <summary>
		/// Builds an unparented grid over n rows with Name n0, n1, … and an int Qty from 0 to n-1.
		/// </summary>
		private static UltraGrid Grid(int rows)
		{
			var table = new DataTable();
			table.Columns.Add("Name");
			table.Columns.Add("Qty", typeof(int));
			for (int i = 0; i < rows; i++)
			{
				table.Rows.Add("n" + i, i);
			}
			return new UltraGrid { DataSource = table };
		}

		[Test]
		public void GridSizerSumsHeaderAndVisibleRows()
		{
			UltraGrid grid = Grid(3);
			grid.Rows[1].Hidden = true;
			int header = grid.DisplayLayout.Bands[0].Columns["Name"].Header.SizeResolved.Height;

			// Hidden row 1 is left out: the size is the header height plus the heights of rows 0
			// and 2.
			Assert.AreEqual(header + grid.Rows[0].Height + grid.Rows[2].Height, GridSizer.GetGridSize(grid));
			GridSizer.AutoSizeGrid(grid);
			GridSizer.AutoSizeGrid(grid);
			// After two calls the grid's Height equals GetGridSize, so a repeated call settles on
			// the same value.
			Assert.AreEqual(GridSizer.GetGridSize(grid), grid.Height);
		}

		[Test]
		public void GridFiltersRoundTripThroughText()
		{
			UltraGrid grid = Grid(3);
			ColumnFilter name = grid.DisplayLayout.Bands[0].ColumnFilters["Name"];
			name.LogicalOperator = FilterLogicalOperator.Or;
			name.FilterConditions.Add(FilterComparisionOperator.Equals, "n1");
			name.FilterConditions.Add(FilterComparisionOperator.Like, "n2");
			grid.DisplayLayout.Bands[0].ColumnFilters["Qty"].FilterConditions.Add(FilterComparisionOperator.GreaterThan, "0");
			// Text layout: column name, logical operator, then one value|comparison entry per
			// condition, all joined by commas.
			string text = InfragisticsHelper.FiltersToString(grid);

			UltraGrid other = Grid(3);
			// The extra Qty,And,5|Bogus entry replaces the earlier Qty filter, and the unknown
			// operator name is read as Equals, as the second assertion shows.
			InfragisticsHelper.ApplyFiltersFromString(other, text + ",Qty,And,5|Bogus");

			Assert.AreEqual("Name,Or,n1|Equals|n2|Like,Qty,And,0|GreaterThan", text);
			Assert.AreEqual("Name,Or,n1|Equals|n2|Like,Qty,And,5|Equals", InfragisticsHelper.FiltersToString(other));
		}
	}
}
