using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using NUnit.Framework;
using SyreRa.EDGE.Forms;

namespace EDGE.Tests
{
	/// <summary>Host jobs that need the tables and keys of the format 002 ships.</summary>
	[TestFixture]
	public class FormatFilesTests : HostFixture
	{
		[Test]
		public void FieldSamples_TheLiteToolShows()
		{
			Form tab = Show<Form>("TabFieldSamples");

			ToolBase lite = Field<UltraToolbarsManager>(tab, "ToolBarManager").Tools["LiteAddItemsToExport"];
			Assert.That(lite.SharedPropsInternal.Visible, Is.True);
		}

		/// <summary>In a domain named "EDGE" (the handler calculates only in the host program): the user types the start and
		/// stop times and the volume into the Well_Redevelopment tab and reads the total time and flow rate there.</summary>
		private static void Redevelop()
		{
			try
			{
				string edd = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".xml");
				File.WriteAllText(edd, EDD.Replace("</EDGE>", "<Well_Redevelopment><sys_loc_code>MW-1</sys_loc_code></Well_Redevelopment></EDGE>"));
				SyreRa.Common.Message.Answer = (text, buttons) => DialogResult.OK;
				Main main = Main.GetInstance();
				main.Show();
				main.OpenFormat(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Formats", "EDGE", "EDGE.xsd"));
				main.OpenEdd(edd);
				main.GetLocationChooser().SelectLocations(new[] { "MW-1" });
				main.ShowTab("Well_Redevelopment");
				Application.DoEvents();
				UltraGrid grid = main.GetTabs().Single(t => t.Name == "Well_Redevelopment").Form.Controls.OfType<UltraGrid>().Single();
				UltraGridRow row = grid.Rows.Single();
				foreach (string[] cell in new[] { new[] { "StartTime", "0930" }, new[] { "StopTime", "1115" }, new[] { "TotalVol", "50" } })
					row.Cells["master|Well_Redevelopment|" + cell[0]].Value = cell[1];
				AppDomain.CurrentDomain.SetData("result", row.Cells["master|Well_Redevelopment|TotalTime"].Text + " " + row.Cells["master|Well_Redevelopment|FlowRate"].Text);
				main.Close();
				File.Delete(edd);
			}
			catch (Exception ex)
			{
				AppDomain.CurrentDomain.SetData("result", ex.ToString());
			}
		}

		[Test]
		public void WellRedevelopment_TheTabShowsTheTotalTimeAndFlowRate()
		{
			AppDomain edge = AppDomain.CreateDomain("EDGE", null, AppDomain.CurrentDomain.SetupInformation);
			edge.DoCallBack(Redevelop);
			string result = (string)edge.GetData("result");
			AppDomain.Unload(edge);

			Assert.That(result, Is.EqualTo("105 0.48"));
		}
	}
}
