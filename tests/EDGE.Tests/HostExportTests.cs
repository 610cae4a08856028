/*
 * Exercises the host's exports and format configuration on top of HostFixture's setup. It covers
 * the chain of custody export as lab XML and as Excel, the Lite export of field samples, custom
 * captions and hiding a tab. The configuration tests work on a copy of the shipped format, so its
 * EDGE_Config.xml can be rewritten for each test. They then reopen the fixture's EDD on that copy.
 */
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;
using ClosedXML.Excel;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using NUnit.Framework;
using SyreRa.EDGE.Forms;

namespace EDGE.Tests
{
	/// <summary>The host's entries: lab EDD export, Lite export, custom captions, tab availability.</summary>
	[TestFixture]
	public class HostExportTests : HostFixture
	{
		/// <summary>
		/// Adds chain of custody COC-1 for LAB1, linking samples S1 and S2 with group VOC, and
		/// their bottles: two VOA40 for S1 and one 1LAG for S2.
		/// </summary>
		private const string COC = @"<COC_v1><chain_of_custody>COC-1</chain_of_custody><lab_code>LAB1</lab_code><shipping_company>UPS</shipping_company></COC_v1>
  <SampleCOCSPM_v1><chain_of_custody>COC-1</chain_of_custody><sys_sample_code>S1</sys_sample_code><method_analyte_group_code>VOC</method_analyte_group_code></SampleCOCSPM_v1>
  <SampleCOCSPM_v1><chain_of_custody>COC-1</chain_of_custody><sys_sample_code>S2</sys_sample_code><method_analyte_group_code>VOC</method_analyte_group_code></SampleCOCSPM_v1>
  <ContractMagSPM_Bottles><sys_sample_code>S1</sys_sample_code><method_analyte_group_code>VOC</method_analyte_group_code><container_code>VOA40</container_code><nbofCont>2</nbofCont></ContractMagSPM_Bottles>
  <ContractMagSPM_Bottles><sys_sample_code>S2</sys_sample_code><method_analyte_group_code>VOC</method_analyte_group_code><container_code>1LAG</container_code><nbofCont>1</nbofCont></ContractMagSPM_Bottles>";

		/// <summary>Opens a copy of the shipped format whose configuration file holds the given settings, and the EDD.</summary>
		private void OpenFormatWithConfig(string settings)
		{
			string source = Path.Combine(TestContext.CurrentContext.TestDirectory, "Formats", "EDGE");
			string copy = Path.Combine(Dir, "Formats", "EDGE");
			foreach (string file in Directory.GetFiles(source, "*", SearchOption.AllDirectories))
			{
				// Substring drops the source folder and its separator to keep the relative path;
				// File.Copy does not overwrite, and this holds because Dir is new for each test.
				string target = Path.Combine(copy, file.Substring(source.Length + 1));
				Directory.CreateDirectory(Path.GetDirectoryName(target));
				File.Copy(file, target);
			}
			// The copied config is replaced so that it holds only the given settings under a
			// Config root.
			File.WriteAllText(Path.Combine(copy, "EDGE_Config.xml"), "<Config version=\"6.5\">" + settings + "</Config>");
			Main.OpenFormat(Path.Combine(copy, "EDGE.xsd"));
			Main.OpenEdd(Path.Combine(Dir, "edd.xml"));
			Application.DoEvents();
		}

		[Test]
		public void CocExport_TheChainOfCustodyAsLabXmlAndAsExcelWithOneRowPerSample()
		{
			File.WriteAllText(Path.Combine(Dir, "coc.xml"), EDD.Replace("</EDGE>", COC + "</EDGE>"));
			Main.OpenEdd(Path.Combine(Dir, "coc.xml"));
			string xml = Path.Combine(Dir, "COC-1.xml"), excel = Path.Combine(Dir, "COC-1.xlsx");

			Assert.That(Main.ExportCoc("COC-1", xml, Main.CocExport.Xml), Is.True);
			Assert.That(Main.ExportCoc("COC-1", excel, Main.CocExport.Excel), Is.True);

			XElement client = XElement.Load(xml);
			Assert.That(client.Name.LocalName, Is.EqualTo("Client"));
			Assert.That((string)client.Element("client_code"), Is.EqualTo("CLIENT-01"));
			// Tasks are compared in order: T2 then T1, as the EDD lists them, each with its COC
			// number and lab.
			Assert.That(client.Elements("Task").Select(t => (string)t.Element("task_code") + "/" + (string)t.Element("COC").Element("coc_number") + "/" + (string)t.Element("COC").Element("lab_code")),
				Is.EqualTo(new[] { "T2/COC-1/LAB1", "T1/COC-1/LAB1" }));
			// Containers read as code x count, so S1:VOA40x2 matches the bottle rows above.
			Assert.That(client.Descendants("Sample").Select(s => (string)s.Element("sys_sample_code") + ":" + string.Join(",", s.Descendants("Container").Select(c => c.Element("container_code").Value + "x" + c.Element("nb_of_containers").Value))),
				Is.EquivalentTo(new[] { "S1:VOA40x2", "S2:1LAGx1" }));
			using (XLWorkbook workbook = new XLWorkbook(excel))
			{
				IXLRange rows = workbook.Worksheet("ECOC").RangeUsed();
				// The sample column is found by its header in the first used row; each row after
				// the header must hold one sample, S1 or S2.
				int sample = rows.FirstRow().Cells().First(c => c.GetString() == "Sample_sys_sample_code").Address.ColumnNumber;
				Assert.That(rows.Rows().Skip(1).Select(r => r.Cell(sample).GetString()), Is.EquivalentTo(new[] { "S1", "S2" }));
			}
		}

		[Test]
		public void LiteExport_TwoSamplesAddedOnFieldSamplesAreWrittenWithTheirForms()
		{
			Form tab = Show<Form>("TabFieldSamples");
			// The Lite export queue is emptied so that only the rows added here are written.
			Main.GetLiteManager().GetExport().Clear();
			// Select makes each row current in the inner grid view; the loop then also marks every
			// grid row selected.
			Select(Find<UltraGrid>(tab, "gridSamples"), r => true);
			foreach (UltraGridRow row in Find<UltraGrid>(tab, "gridSamples").Rows)
				row.Selected = true;
			UltraToolbarsManager tools = Field<UltraToolbarsManager>(tab, "ToolBarManager");
			AnswerMessageBoxes(() => tools.Click(tools.Tools["LiteAddItemsToExport"]));
			string file = Path.Combine(Dir, "lite.xml");

			Main.ExportLite(file);

			XElement export = XElement.Load(file);
			// Messages stays empty only if no message was answered and no modal box was closed
			// while items were added.
			Assert.That(Messages, Is.Empty);
			Assert.That(export.Elements("Form").Select(f => (string)f.Attribute("task") + "/" + (string)f.Attribute("location") + "/" + (string)f.Attribute("title")),
				Is.EquivalentTo(new[] { "T1/MW-1/TabFieldSamples", "T2/MW-2/TabFieldSamples" }));
			Assert.That(export.Elements("Form").Select(f => string.Join(",", f.Elements("Group").Elements("FieldSample_v1").Select(r => (string)r.Element("sys_sample_code")))),
				Is.EquivalentTo(new[] { "S1", "S2" }));
			// Only S1 has a field result, so a single FieldResults_v1 element with 7.1 is written.
			Assert.That(export.Descendants("FieldResults_v1").Select(r => (string)r.Element("result_value")), Is.EqualTo(new[] { "7.1" }));
		}

		[Test]
		public void CustomCaptions_NameTheHostsTaskAndLocationList()
		{
			OpenFormatWithConfig("<Caption><default>Location</default><custom>Well</custom></Caption><Caption><default>Task</default><custom>Job</custom></Caption>");

			// Location becomes Well and Task becomes Job, with the label and filter box in plural
			// form, while Sample has no custom caption and keeps its default.
			Assert.That(Find<Label>(Main, "taskLocationsLabel").Text, Is.EqualTo("Job / Wells"));
			Assert.That(Find<CheckBox>(Main, "locationFilter").Text, Is.EqualTo("Show selected wells only"));
			Assert.That(Main.GetCaption(SyreRa.EDGE.FormatConfig.CustomCaption.Sample), Is.EqualTo("Sample"));
		}

		[Test]
		public void TabAvailability_ATabTheFormatMakesUnavailableIsNotCreated()
		{
			OpenFormatWithConfig("<ITab><name>Equipment_v1</name><caption>Equipment</caption><visible>false</visible></ITab>");

			// With visible false, Equipment_v1 is left out of the tab list, while the other tabs
			// are still created.
			Assert.That(Main.GetTabs().Select(t => t.Name), Does.Not.Contain("Equipment_v1").And.Contain("Equipment Calibration").And.Contain("TabFieldSamples"));
		}
	}
}
