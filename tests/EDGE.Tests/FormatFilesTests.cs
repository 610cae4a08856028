using System.Windows.Forms;
using Infragistics.Win.UltraWinToolbars;
using NUnit.Framework;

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
	}
}
