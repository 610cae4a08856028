/*
 * Tests the data-logger readers in Import. Each reader loads an instrument file into table t of a
 * format definition and returns a result. Header facts appear as rows starting with #, such as
 * casrn, units, series, loggerid and sys_loc_code, and data rows follow. Culture is set to
 * invariant before each test so number and date text parse the same way on any machine. Efd
 * supplies the default columns plus rt_lookup and rt_equipment reference tables, which the
 * LevelTroll readers use to turn an equipment code into a location.
 */
using System;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using NUnit.Framework;
using SyreRa.EDGE.Extra.DataLoggers;
using SyreRa.EDP;

namespace SyreRa.EDGE.Extra.Tests
{
	[TestFixture]
	public class ImportTests
	{
		[SetUp]
		public void Culture()
		{
			System.Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;
		}

		/// <summary>
		/// With no arguments the columns are date, sys_loc_code, depth and c3 to c11 (Range(3, 9)
		/// yields 3 to 11), 12 in all. rt_equipment pairs EQ5 with W5 and EQ7 with W7, which is
		/// where the W5 and W7 locations below come from.
		/// </summary>
		internal static EddFormatDefinition Efd(params string[] columns)
		{
			var efd = new EddFormatDefinition();
			var table = new EddTable("t");
			foreach (string c in columns.Length > 0 ? columns : new[] { "date", "sys_loc_code", "depth" }.Concat(Enumerable.Range(3, 9).Select(i => "c" + i)).ToArray())
			{
				table.Columns.Add(c);
			}
			efd.Tables.Add(table);
			var lookup = efd.package.Tables.Add("rt_lookup");
			lookup.Columns.Add("lookup_type"); lookup.Columns.Add("lookup_desc"); lookup.Columns.Add("lookup_code");
			lookup.Rows.Add("Insitu_Level500", "rt_equipment", "sys_loc_code");
			lookup.Rows.Add("Insitu_LevelTroll", "rt_equipment", "sys_loc_code");
			var equipment = efd.package.Tables.Add("rt_equipment");
			equipment.Columns.Add("equipment_code"); equipment.Columns.Add("sys_loc_code");
			equipment.Rows.Add("EQ5", "W5");
			equipment.Rows.Add("EQ7", "W7");
			return efd;
		}

		internal static string Dump(DataTable table)
		{
			// Rows are joined by newlines and fields by |. Trailing empty fields are trimmed,
			// while leading ones stay, as in "#units|||C|pH".
			return string.Join("\n", table.Rows.Cast<DataRow>().Select(r => string.Join("|", r.ItemArray).TrimEnd('|')));
		}

		private static string Lines(int count, params string[] at)
		{
			var lines = Enumerable.Repeat("x,y", count).ToArray();
			for (int i = 0; i < at.Length; i += 2)
			{
				lines[int.Parse(at[i])] = at[i + 1];
			}
			return string.Join("\n", lines);
		}

		/// <summary>
		/// Calls the public static reader by name with the temp file, the definition and table t.
		/// It returns the boxed result, shown as True or False, followed by the table dump.
		/// </summary>
		private static object Run(string method, string content)
		{
			var efd = Efd();
			string file = Path.GetTempFileName();
			File.WriteAllText(file, content);
			object result = typeof(Import).GetMethod(method).Invoke(null, new object[] { file, efd, "t" });
			File.Delete(file);
			return result + "\n" + Dump(efd.Tables["t"]);
		}

		/// <summary>
		/// Each case gives the file text and the expected result plus dump. The last two cases are
		/// files cut short: the result is False, and only rows read before the end, if any, are
		/// written.
		/// </summary>
		[TestCase("ImportYSI556ProPlus", "Serial,1\nTIMESTAMP,SITE,Temp (C),pH (pH),COMMENT\n01/02/2020 10:00:00,W1,12.3,7.1,x\n01/02/2020 10:05:00,W1,12.4,7.2,y",
			"True\n#casrn|||Temp|pH\n#units|||C|pH\n01/02/2020 10:00|W1||12.3|7.1\n01/02/2020 10:05|W1||12.4|7.2")]
		[TestCase("ImportYSI6600v2", "DATE TIME,DEPTH,Temp,pH\nMM/dd/yyyy HH:mm:ss,m,C,pH\n01/02/2020 10:00:00,1.5,12.3,7.1\n01/02/2020 10:05:00,1.6,12.4,7.2",
			"True\n#casrn|||Temp|pH\n#units||m|C|pH\n01/02/2020 10:00||1.5|12.3|7.1\n01/02/2020 10:05||1.6|12.4|7.2")]
		[TestCase("ImportEXO1", "SONDE ID,123\nDate (MM/dd/yyyy),Time (HH:mm:ss),Time (Fract. Sec),Site Name,Depth m,Temp °C,pH\n01/02/2020,10:00:00,0,W1,1.5,12.3,7.1\n01/02/2020,10:05:00,0,W1,1.6,12.4,7.2",
			"True\n#casrn|||Temp|pH\n#units||m|°C\n01/02/2020 10:00|W1|1.5|12.3|7.1\n01/02/2020 10:05|W1|1.6|12.4|7.2")]
		[TestCase("ImportHoribaU", "NO,DATE,TIME,SITE,Temp,1,pH,2\n,,,,,degC,,pH\n1,2020/01/02,10:00:00,S1,12.3,,7.1,\n2,2020/01/02,10:05:00,S1,-,,7.2,",
			"True\n#casrn|||Temp|pH\n#units|||degC|pH\n01/02/2020 10:00|S1||12.3|7.1\n01/02/2020 10:05|S1|||7.2")]
		[TestCase("ImportTOA5", "TOA5,ST1,CR1000\nTIMESTAMP,RECORD,Level,Temp\nTS,RN,m,C\n,,Smp,Smp\n\"2020-01-02 10:00:00\",1,1.5,12.3\n\"2020-01-02 10:05:00\",2,1.6,12.4",
			"True\n#sys_loc_code|ST1\n#loggerid|ST1\n#series|Level|Temp\n#units|m|C\n2020-01-02 10:00:00|1.5|12.3\n2020-01-02 10:05:00|1.6|12.4")]
		[TestCase("ImportSolinstlogger", "Serial_number:\nS123\nLocation:\nW9\nLEVEL\nUNIT: m\nOffset: 0.5 m\nTEMPERATURE\nUNIT: C\nDate,Time,ms,LEVEL,TEMPERATURE\n2020/01/02,10:00:00,0,1.23,10.5\n2020/01/02,10:05:00,0,1.24,10.6",
			"True\n#sys_loc_code|W9\n#Offset|0.5\n#series|LEVEL|TEMPERATURE\n#units|m|C\n#loggerid|S123_W9\n2020/01/02 10:00:00|1.23|10.5\n2020/01/02 10:05:00|1.24|10.6")]
		[TestCase("ImportSolinstBarologger", "Serial_number:\nS123\nLocation:\nW9\nLEVEL\nUNIT: kPa\nDate,Time,ms,LEVEL\n2020/01/02,10:00:00,0,101.2\n2020/01/02,10:05:00,0,101.3",
			"False\n#series|LEVEL\n#units|kPa\n#loggerid|S123\n2020/01/02 10:00:00|101.2\n2020/01/02 10:05:00|101.3")]
		[TestCase("ImportSolinstloggerXml", Xle, "False\n#loggerid|S1_W1\n#sys_loc_code|W1\n#series|LEVEL|TEMPERATURE\n#units|m|C\n#Offset|0.5\n2020/01/02 10:00:00|1.23|10.5\n2020/01/02 10:05:00|1.24|10.6")]
		[TestCase("ImportSolinstBarologgerXml", Xle, "False\n#loggerid|S1\n#series|LEVEL|TEMPERATURE\n#units|m|C\n#Offset|0.5\n2020/01/02 10:00:00|1.23|10.5\n2020/01/02 10:05:00|1.24|10.6")]
		[TestCase("ImportYSI556ProPlus", "TIMESTAMP,Temp (C)\n01/02/2020 10:00:00,12.3", "False\n")]
		[TestCase("ImportTOA5", "TOA5,ST1\nTIMESTAMP,RECORD,Level", "False\n#sys_loc_code|ST1\n#loggerid|ST1\n#series|Level")]
		public void ImportLoggerFile(string method, string content, string expected)
		{
			Assert.AreEqual(expected, Run(method, content));
		}

		/// <summary>
		/// A Solinst XML file with a serial, a location, two channels (LEVEL with a 0.5 m offset,
		/// and TEMPERATURE) and two logs. Both XML readers return False yet still write rows. The
		/// logger variant joins serial and location as S1_W1, while the barologger variant uses S1
		/// alone.
		/// </summary>
		private const string Xle = "<?xml version=\"1.0\" encoding=\"windows-1250\"?>\n<Body_xle>\n<Instrument_info><Serial_number>S1</Serial_number></Instrument_info>\n"
			+ "<Instrument_info_data_header><Location>W1</Location></Instrument_info_data_header>\n"
			+ "<Ch1_data_header><Identification>LEVEL</Identification><Unit>m</Unit><Parameters><Offset Val=\"0.5\" Unit=\"m\" /></Parameters></Ch1_data_header>\n"
			+ "<Ch2_data_header><Identification>TEMPERATURE</Identification><Unit>C</Unit></Ch2_data_header>\n<Data>\n"
			+ "<Log id=\"1\"><Date>2020/01/02</Date><Time>10:00:00</Time><ch1>1.23</ch1><ch2>10.5</ch2></Log>\n"
			+ "<Log id=\"2\"><Date>2020/01/02</Date><Time>10:05:00</Time><ch1>1.24</ch1><ch2>10.6</ch2></Log>\n</Data>\n</Body_xle>";

		[Test]
		public void ImportFixedLayoutLoggers()
		{
			Assert.AreEqual("True\n#casrn|||Temperature|pH\n#units|||C|pH\n02/01/2020 10:00|EQ1||12.3|7.1\n02/01/2020 10:05|EQ1||12.4|7.2",
				Run("ImportSmarTrollMP", Lines(12, "2", "Location,EQ1", "9", "Created,Temperature (C),pH (pH)", "10", "2020-01-02 10:00:00,12.3,7.1", "11", "2020-01-02 10:05:00,12.4,7.2")));
			Assert.AreEqual("True\n#loggerid|LG1\n#depth|12.5\n#depth_unit|ft\n#series|Elapsed Time|Pressure|Temperature\n#units|Seconds|PSI|C\n#sys_loc_code|W5|W5|W5\n"
				+ "01/02/2020 10:00:00|0|1.5|12.3\n01/02/2020 10:05:00|300|1.6|12.4",
				Run("ImportLevelTroll500", Lines(78, "14", "Logger ID,LG1", "15", "Equipment,EQ5", "73", ",12.5ft", "75", "Date and Time,Seconds,Pressure (PSI),Temperature (C)",
					"76", "2020-01-02 10:00:00,0,1.5,12.3", "77", "2020-01-02 10:05:00,300,1.6,12.4")));
			// The older LevelTroll file is tab separated. Device EQ7 gives W7, and the two-digit
			// year 20 reads as 2020. The result is False even though rows are written.
			Assert.AreEqual("False\n#sys_loc_code|W7|W7|W7\n#loggerid|EQ7\n#series|ET|Pressure|Temp\n#units|sec|psi|C\n01/02/2020 10:00:00|0|1.5|12.3\n01/02/2020 10:05:00|300|1.6|12.4",
				Run("ImportLevelTroll", Lines(14, "6", "Device\tEQ7", "8", "Chan[1]", "9", "Pressure\tTemp", "10", "Date\tTime\tET (sec)\tpsi\tC",
					"12", "01/02/20\t10:00:00\t0\t1.5\t12.3", "13", "01/02/20\t10:05:00\t300\t1.6\t12.4")));
		}

		[TestCase("Depth,")]
		[TestCase("")]
		public void ImportLevelTroll500KeepsDepthMarkers(string depthLine)
		{
			// A depth line with no value, or an empty one, still yields bare #depth and
			// #depth_unit rows.
			Assert.AreEqual("True\n#loggerid|LG1\n#depth\n#depth_unit\n#series|Elapsed Time|Pressure\n#units|Seconds|PSI\n#sys_loc_code|W5|W5\n01/02/2020 10:00:00|0|1.5",
				Run("ImportLevelTroll500", Lines(77, "14", "Logger ID,LG1", "15", "Equipment,EQ5", "73", depthLine, "75", "Date and Time,Seconds,Pressure (PSI)", "76", "2020-01-02 10:00:00,0,1.5")));
		}

		[TestCase("ImportYSI556ProPlus")]
		[TestCase("ImportYSI6600v2")]
		[TestCase("ImportEXO1")]
		[TestCase("ImportHoribaU")]
		[TestCase("ImportSmarTrollMP")]
		[TestCase("ImportLevelTroll")]
		[TestCase("ImportTOA5")]
		[TestCase("ImportSolinstlogger")]
		public void UnreadableFileGivesFalseAndNoRows(string method)
		{
			var efd = Efd();
			// A path that cannot be opened makes the reader return false rather than throw, and it
			// adds no rows.
			Assert.AreEqual(false, typeof(Import).GetMethod(method).Invoke(null, new object[] { "/nonexistent/file.csv", efd, "t" }));
			Assert.AreEqual(0, efd.Tables["t"].Rows.Count);
		}

		[TestCase("10,16", 13f)]
		[TestCase("10.5", 10.5f)]
		public void InterpolatedValueOverReadingsHoursApart(string values, float expected)
		{
			var datum = new DataTable();
			datum.Columns.Add("datum_utc_dt", typeof(DateTime)); datum.Columns.Add("datum_value", typeof(decimal));
			string[] v = values.Split(',');
			for (int i = 0; i < v.Length; i++)
			{
				// Readings are two hours apart starting at 08:00, so "10,16" gives 10 at 08:00 and
				// 16 at 10:00.
				datum.Rows.Add(new DateTime(2024, 1, 15, 8 + 2 * i, 0, 0), decimal.Parse(v[i]));
			}
			// 09:00 is halfway between them, so the value is 13. A single reading gives back its
			// own value.
			Assert.AreEqual(expected, Import.InterpolatedValue(datum.Select(), new DateTime(2024, 1, 15, 9, 0, 0)));
		}

		[Test]
		public void ImportGA2000KeepsUnitsAcrossFiles()
		{
			var efd = Efd("sys_loc_code", "ID", "DATE", "CH4", "CO2", "O2", "Model_Serial", "task_code");
			string file = Path.GetTempFileName();
			// Line one holds model and serial, line two the column names, line three the units
			// (CH4 and CO2 as %, O2 blank).
			File.WriteAllText(file, "GEM2000,V1.2,Serial No,G123\nID,DATE,CH4,CO2,O2\n,,%,%,\nW1,01/02/2020 10:00,1.5,2.5,20.1\nW2,01/02/2020 11:00,0.5,3.0,20.5\n");
			// Task code T1 fills task_code on every row. Model_Serial takes the whole first line,
			// so the second file, which has no model line, leaves both blank.
			GA2000Result first = Import.ImportGA2000(file, efd, "t", "T1");
			File.WriteAllText(file, "ID,DATE,CH4,CO2,O2\n,,,%vol,%\nW3,02/02/2020 10:00,,1.0,19.9\n");
			GA2000Result second = Import.ImportGA2000(file, efd, "t", "");
			GA2000Result missing = Import.ImportGA2000("/nonexistent/file.csv", efd, "t", "");
			File.Delete(file);

			// The flags expected are ImportResult, NewUnitSet and OldUnitExists, in that order.
			Assert.AreEqual(new[] { true, false, false }, new[] { first.ImportResult, first.NewUnitSet, first.OldUnitExists });
			Assert.AreEqual(new[] { true, true, true }, new[] { second.ImportResult, second.NewUnitSet, second.OldUnitExists });
			Assert.IsFalse(missing.ImportResult);
			// One #Unit_Row merges both files. CH4 keeps % because the second file leaves it
			// blank, CO2 changes to %vol, and O2 takes % from the second file. ID is copied into
			// sys_loc_code.
			Assert.AreEqual("#Unit_Row|||%|%vol|%\nW1|W1|01/02/2020 10:00|1.5|2.5|20.1|GEM2000,V1.2,Serial No,G123|T1\nW2|W2|01/02/2020 11:00|0.5|3.0|20.5|GEM2000,V1.2,Serial No,G123|T1\n"
				+ "W3|W3|02/02/2020 10:00||1.0|19.9", Dump(efd.Tables["t"]));
		}
	}
}
