/*
 * Runs the example program's containers verb from start to finish. It writes a small data file,
 * locates EDGE.xsd relative to the test directory, and lets a WinForms timer drive the modal
 * dialog the verb opens. The timer waits for a visible COCContainerForm and records its rows. It
 * then picks VOA40 on MW-2-01's Please select row, sets that row's count to 5 and clicks Close.
 * Any exception is kept and the form closed so that Main can still return. The saved file is then
 * read back to check that the new bottle row was stored.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using NUnit.Framework;
using SyreRa.EDGE.Extra.COC;

namespace SyreRa.EDGE.Extra.Tests
{
	[TestFixture]
	public class ExtraExampleTests
	{
		[Test]
		public void ContainersVerbSavesCodeAndCountChosenInDialog()
		{
			// MW-1-01 has VOA40 ×3 and P500 ×1; MW-2-01 has only P500 ×1.
			string edd = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".xml");
			File.WriteAllText(edd, "<EDGE>"
				+ "<SampleCOCSPM_v1><sys_sample_code>MW-1-01</sys_sample_code><spm_contract_mag_id>11</spm_contract_mag_id><number_of_containers>4</number_of_containers></SampleCOCSPM_v1>"
				+ "<SampleCOCSPM_v1><sys_sample_code>MW-2-01</sys_sample_code><spm_contract_mag_id>12</spm_contract_mag_id><number_of_containers>1</number_of_containers></SampleCOCSPM_v1>"
				+ "<ContractMagSPM_Bottles><sys_sample_code>MW-1-01</sys_sample_code><container_code>VOA40</container_code><nbofCont>3</nbofCont></ContractMagSPM_Bottles>"
				+ "<ContractMagSPM_Bottles><sys_sample_code>MW-1-01</sys_sample_code><container_code>P500</container_code><nbofCont>1</nbofCont></ContractMagSPM_Bottles>"
				+ "<ContractMagSPM_Bottles><sys_sample_code>MW-2-01</sys_sample_code><container_code>P500</container_code><nbofCont>1</nbofCont></ContractMagSPM_Bottles></EDGE>");
			// Climbs four levels from the test output directory to reach the format schema.
			string xsd = Path.GetFullPath(Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../../002_Forms/Format/EDGE/EDGE.xsd"));
			string shown = null;
			Exception failure = null;
			// A Forms timer ticks through the message loop that the dialog's modal loop keeps
			// running while Main is blocked.
			Timer timer = new Timer { Interval = 200 };
			timer.Tick += (s, e) =>
			{
				COCContainerForm form = Application.OpenForms.OfType<COCContainerForm>().FirstOrDefault();
				// Keeps ticking every 200 ms until the dialog exists and is visible.
				if (form == null || !form.Visible)
					return;
				// Stopped first so that the DoEvents calls inside this handler cannot start the
				// same edits again.
				timer.Stop();
				try
				{
					UltraGrid grid = (UltraGrid)typeof(COCContainerForm).GetField("ultraGrid1", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
					// Captures the rows before any edit as sample and container code pairs.
					shown = string.Join(";", grid.Rows.Cast<UltraGridRow>().Select(r => r.Cells["sample_id"].Value + " " + r.Cells["container_code"].Value));
					DataGridView view = grid.Controls.OfType<DataGridView>().Single();
					// a code chosen on the sample's "Please select" row (a new one is added while the pick is edited), then its count
					foreach (var edit in new[] { Tuple.Create("Please select", "container_code", "VOA40"), Tuple.Create("VOA40", "container_total", "5") })
					{
						// Rows are searched again by sample and current code on each pass. The
						// first edit turns the Please select row into VOA40 and adds another
						// Please select row.
						Application.DoEvents();
						int row = view.Rows.Cast<DataGridViewRow>().First(v => ((UltraGridRow)v.Tag).Cells["sample_id"].Value.Equals("MW-2-01") && ((UltraGridRow)v.Tag).Cells["container_code"].Value.Equals(edit.Item1)).Index;
						view.CurrentCell = view[edit.Item2, row];
						view.BeginEdit(true);
						if (view.EditingControl is ComboBox combo)
							combo.SelectedIndex = combo.Items.IndexOf(edit.Item3);
						else
							view.EditingControl.Text = edit.Item3;
						// Letting messages run before EndEdit gives the combo's selection change a
						// chance to reach the grid.
						Application.DoEvents();
						view.EndEdit();
						Application.DoEvents();
					}
					form.Controls.OfType<Button>().Single(b => b.Text == "Close").PerformClick();
				}
				catch (Exception ex)
				{
					// Keeps the failure for the assertion. Closing the form lets Main return
					// instead of leaving the test hung on the dialog.
					failure = ex;
					form.Close();
				}
			};
			timer.Start();

			// Arguments are the verb, the data file and the schema; 0 is the success exit code.
			Assert.AreEqual(0, ExtraExample.Program.Main(new[] { "containers", edd, xsd }));
			Assert.IsNull(failure, failure?.ToString());

			// Each sample shows a header row with an empty code, its bottle rows, then a Please
			// select row.
			Assert.AreEqual("MW-1-01 ;MW-1-01 VOA40;MW-1-01 P500;MW-1-01 Please select;MW-2-01 ;MW-2-01 P500;MW-2-01 Please select", shown);
			DataSet saved = new DataSet();
			saved.ReadXml(edd);
			// The new MW-2-01 VOA40 row comes last, with the count 5 that was typed.
			Assert.AreEqual("MW-1-01 VOA40 3;MW-1-01 P500 1;MW-2-01 P500 1;MW-2-01 VOA40 5", string.Join(";", saved.Tables["ContractMagSPM_Bottles"].Rows.Cast<DataRow>().Select(r => r["sys_sample_code"] + " " + r["container_code"] + " " + r["nbofCont"])));
			File.Delete(edd);
		}
	}
}
