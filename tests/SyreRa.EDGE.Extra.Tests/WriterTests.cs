/*
 * Builds EDD data sets from comma-separated table specs and checks the chain-of-custody and
 * boring-log output of the XML, flat Excel and Excel table writers against exact text. XML output
 * is read back as a string. ReadWorkbook flattens each workbook into one line per sheet, so a
 * whole workbook compares as a single string. Each test writes to a temporary file and deletes it
 * afterwards.
 */
using System.Data;
using System.IO;
using System.Linq;
using ClosedXML.Excel;
using NUnit.Framework;
using SyreRa.EDGE.Extra.COC;
using SyreRa.EDP;

namespace SyreRa.EDGE.Extra.Tests
{
	[TestFixture]
	public class WriterTests
	{
		/// <summary>
		/// Column names and row values are split on ',', so no value can itself hold a comma.
		/// Tables are added as EddTable for an EddFormatDefinition and as a plain DataTable for its
		/// package.
		/// </summary>
		private static void AddTable(DataSet set, string name, string columns, params string[] rows)
		{
			DataTable table = set is EddFormatDefinition ? new EddTable(name) : new DataTable(name);
			foreach (string c in columns.Split(','))
			{
				table.Columns.Add(c);
			}
			foreach (string r in rows)
			{
				table.Rows.Add(r.Split(','));
			}
			set.Tables.Add(table);
		}

		/// <summary>
		/// COC1 goes to LAB1, whose custom_field_4 value CLI9 becomes the client code, and COC2
		/// goes to LAB2 with DHL. S1 has two bottle types and one field result, S2 belongs to COC2,
		/// and the '#S1' row must not show up as a sample.
		/// </summary>
		private static EddFormatDefinition CocEdd()
		{
			var efd = new EddFormatDefinition();
			AddTable(efd.package, "rt_company", "company_code,custom_field_4", "LAB1,CLI9", "LAB2,CLI8");
			AddTable(efd, "Facility_v1", "facility_code,facility_name", "F1,Fac");
			AddTable(efd, "Task_v1", "task_code,client", "T1,C", "T2,D");
			AddTable(efd, "COC_v1", "chain_of_custody,lab_code,shipping_company", "COC1,LAB1,UPS", "COC2,LAB2,DHL");
			AddTable(efd, "SampleCOCSPM_v1", "chain_of_custody,sys_sample_code,method_analyte_group_code", "COC1,S1,MAG1", "COC2,S2,MAG1");
			AddTable(efd, "FieldSample_v1", "sys_sample_code,task_code,medium", "S1,T1,WATER", "S2,T2,SOIL", "#S1,T1,note");
			AddTable(efd, "COC_Analysis_v1", "sys_sample_code,method_analyte_group_code,cas_rn,chemical_name", "S1,MAG1,7440-66-6,Zinc");
			AddTable(efd, "ContractMagSPM_Bottles", "sys_sample_code,method_analyte_group_code,container_code,nbofCont", "S1,MAG1,250HDPE,2", "S1,MAG1,40VOA,3", "S2,MAG1,1LAG,1");
			AddTable(efd, "FieldResults_v1", "sys_sample_code,cas_rn,result_value", "S1,PH,7.1");
			return efd;
		}

		private static string ReadWorkbook(string file)
		{
			using (var workbook = new XLWorkbook(file))
			{
				// Sheets are joined with newlines, rows with '/', and cells with '|', giving for
				// example 'COC_v1:shipping_company/DHL'.
				return string.Join("\n", workbook.Worksheets.Select(ws => ws.Name + ":" + string.Join("/", ws.RangeUsed().Rows().Select(r => string.Join("|", r.Cells().Select(c => c.GetString()))))));
			}
		}

		[Test]
		public void WriteCocAsXml()
		{
			var efd = CocEdd();
			string file = Path.GetTempFileName();
			Assert.IsTrue(new EDDXMLWriter().Write(efd, EDDWriterConfiguration.GetDefaultXMLCOCFormat(efd, "COC1"), file));
			string xml = File.ReadAllText(file);
			File.Delete(file);

			// Only COC1 is written, so S2 and the '#S1' row are absent. The Zinc analysis and both
			// containers nest under MAG1, and the PH field result sits under the sample.
			Assert.AreEqual("<?xml version=\"1.0\" encoding=\"utf-8\"?><Client><client_code>CLI9</client_code><facility_code>F1</facility_code><facility_name>Fac</facility_name>"
				+ "<Task><task_code>T1</task_code><client>C</client><COC><coc_number>COC1</coc_number><shipping_company>UPS</shipping_company><lab_code>LAB1</lab_code>"
				+ "<Sample><sys_sample_code>S1</sys_sample_code><medium>WATER</medium><Analysis_Suite><name>MAG1</name>"
				+ "<Analysis><analysis>7440-66-6</analysis><analysis_name>Zinc</analysis_name></Analysis>"
				+ "<Containers><Container><container_code>250HDPE</container_code><nb_of_containers>2</nb_of_containers></Container>"
				+ "<Container><container_code>40VOA</container_code><nb_of_containers>3</nb_of_containers></Container></Containers></Analysis_Suite>"
				+ "<Field_Results><Results><analysis>PH</analysis><result>7.1</result></Results></Field_Results></Sample></COC></Task></Client>", xml);
		}

		[Test]
		public void WriteCocAsExcel()
		{
			var efd = CocEdd();
			string flat = Path.GetTempFileName() + ".xlsx", tables = Path.GetTempFileName() + ".xlsx";
			Assert.IsTrue(new EDDExcelWriter().Write(efd, EDDWriterConfiguration.GetDefaultExcelCOCFormat(efd, "COC1"), flat));
			Assert.IsTrue(new EDDExcelTableWriter().Write(efd, EDDWriterConfiguration.GetCOCOptions(efd, "COC2"), tables));

			// The flat sheet has one header row and one data row. S1's two containers add cells
			// after the container columns, codes first and then counts.
			Assert.AreEqual("ECOC:Client_company_code|Client_company_name|Task_task_code|Task_client|COC_coc_number|COC_shipping_company|Sample_sys_sample_code|Sample_medium"
				+ "|Analysis_Suite_name|Container_container_code|Container_nb_of_containers/F1|Fac|T1|C|COC1|UPS|S1|WATER|MAG1|250HDPE|40VOA|2|3", ReadWorkbook(flat));
			// GetCOCOptions for COC2 gives a single COC_v1 sheet holding only its shipping
			// company.
			Assert.AreEqual("COC_v1:shipping_company/DHL", ReadWorkbook(tables));
			File.Delete(flat);
			File.Delete(tables);
		}

		[Test]
		public void WriteCocWhoseSampleCodeHasAQuote()
		{
			var efd = new EddFormatDefinition();
			AddTable(efd.package, "rt_company", "company_code", "LAB1");
			AddTable(efd, "Task_v1", "task_code", "T1");
			AddTable(efd, "COC_v1", "chain_of_custody,lab_code", "COC1,LAB1");
			AddTable(efd, "SampleCOCSPM_v1", "chain_of_custody,sys_sample_code,method_analyte_group_code", "COC1,MW-1'D,MAG1");
			AddTable(efd, "FieldSample_v1", "sys_sample_code,task_code", "MW-1'D,T1");
			AddTable(efd, "ContractMagSPM_Bottles", "sys_sample_code,method_analyte_group_code,container_code", "MW-1'D,MAG1,250HDPE");
			string file = Path.GetTempFileName();
			Assert.IsTrue(new EDDXMLWriter().Write(efd, EDDWriterConfiguration.GetDefaultXMLCOCFormat(efd, "COC1"), file));
			string xml = File.ReadAllText(file);
			File.Delete(file);

			// The apostrophe in MW-1'D does not stop the sample from matching its COC and bottle
			// rows. With no medium, analysis or field result data, those elements are left out.
			StringAssert.Contains("<Sample><sys_sample_code>MW-1'D</sys_sample_code><Analysis_Suite><name>MAG1</name><Containers><Container><container_code>250HDPE</container_code></Container></Containers></Analysis_Suite>", xml);
		}

		[Test]
		public void WriteCocAsExcelTablesKeepsEachGroupsRow()
		{
			var efd = CocEdd();
			string file = Path.GetTempFileName() + ".xlsx";
			Assert.IsTrue(new EDDExcelTableWriter().Write(efd, EDDWriterConfiguration.GetDefaultXMLCOCFormat(efd, "COC1"), file));

			using (var workbook = new XLWorkbook(file))
			{
				// The table writer puts each group on its own sheet with one row per group entry,
				// so both S1 containers appear as separate rows.
				Assert.AreEqual("Client:client_code|facility_code|facility_name/CLI9|F1|Fac\nTask:task_code|client/T1|C\nSample:sys_sample_code|medium/S1|WATER\nContainer:container_code|nb_of_containers/250HDPE|2/40VOA|3",
					string.Join("\n", new[] { "Client", "Task", "Sample", "Container" }.Select(n => n + ":" + string.Join("/", workbook.Worksheet(n).RangeUsed().Rows().Select(r => string.Join("|", r.Cells().Select(c => c.GetString())))))));
			}
			File.Delete(file);
		}

		[Test]
		public void WriteBoringLogTablesTakeEachPointsComponents()
		{
			var efd = new EddFormatDefinition();
			AddTable(efd, "Location_v1", "sys_loc_code", "B-1", "B-2");
			AddTable(efd, "lithology_component_geo", "sys_loc_code,depth,component_code,value,material", "B-1,2.5,CLAY,40,CL", "B-1,2.5,SAND,60,CL", "B-2,2.5,CLAY,70,CH");
			string file = Path.GetTempFileName() + ".xlsx";
			Assert.IsTrue(new EDDExcelTableWriter().Write(efd, EDDWriterConfiguration.GetDefaultExcelTableFormat(efd), file));

			// Components become columns for each point and depth: B-1 has CLAY 40 and SAND 60,
			// while B-2 has only CLAY 70 and an empty SAND cell. The material value fills USCS
			// Group Name.
			Assert.AreEqual("Point:PointID/B-1/B-2\nLithology Rock:PointID|Depth/B-1|2.5/B-2|2.5\n"
				+ "Lithology Soil:PointID|Depth|USCS Group Name|CLAY|SAND/B-1|2.5|CL|40|60/B-2|2.5|CH|70|", ReadWorkbook(file));
			File.Delete(file);
		}
	}
}
