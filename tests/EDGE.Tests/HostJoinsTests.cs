using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using NUnit.Framework;

namespace EDGE.Tests
{
	/// <summary>The host's joins of issue 19: handler errors on the grid, logger import, file attach, snapshots, rows sent between tabs.</summary>
	[TestFixture]
	public class HostJoinsTests : HostFixture
	{
		private static string Key(string table, string column) => "master|" + table + "|" + column;

		[Test]
		public void HandlerError_FieldDuplicateWithoutParent_ShownOnTheGridCell()
		{
			Form tab = Show<Form>("TabFieldSamples");
			UltraGrid samples = Find<UltraGrid>(tab, "gridSamples");
			Func<UltraGridRow, bool> s1 = r => r.Cells[Key("FieldSample_v1", "sys_sample_code")].Text == "S1";
			Edit(samples, s1, Key("FieldSample_v1", "sample_type_code"), "FD");

			Assert.That(Rows(Table("FieldSample_v1"), "sys_sample_code = 'S1'").Single().GetColumnError("parent_sample_code"), Is.EqualTo("ParentSampleCodeIsNull"));
			DataGridView view = samples.Controls.OfType<DataGridView>().Single();
			DataGridViewRow row = view.Rows.Cast<DataGridViewRow>().First(r => s1((UltraGridRow)r.Tag));
			Assert.That(row.Cells[Key("FieldSample_v1", "parent_sample_code")].ErrorText, Is.EqualTo("ParentSampleCodeIsNull"));
			Assert.That(row.Cells[Key("FieldSample_v1", "sample_type_code")].ErrorText, Is.Empty);
		}
	}
}
