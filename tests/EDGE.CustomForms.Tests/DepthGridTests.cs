/*
 * Parses a depth-section definition, fills its table with intervals for two locations and checks
 * that the grid, refreshed for one location, draws labels only for that location's intervals.
 */
using System.Collections.Generic;
using System.Linq;
using EDGE.CustomForms.Controls;
using NUnit.Framework;

namespace EDGE.CustomForms.Tests
{
    [TestFixture, Apartment(System.Threading.ApartmentState.STA)]
    public class DepthGridTests : FormatFixture
    {
        [Test]
        public void DepthGridDrawsTheLocationsIntervals()
        {
            const string text = "50|lithology_field_geo|start_depth|End_Depth|Lithology|-256|sample_matrix_code";
            DepthGridControl.FormatSection section;
            // The same text must come back unchanged from ToString after Parse, which the first
            // assertion checks.
            Assert.IsTrue(DepthGridControl.FormatSection.Parse(text, out section));
            AddRow("lithology_field_geo", "sys_loc_code", "MW-1", "start_depth", "0", "End_Depth", "2", "sample_matrix_code", "SO");
            AddRow("lithology_field_geo", "sys_loc_code", "MW-1", "start_depth", "2", "End_Depth", "5", "sample_matrix_code", "GW");
            AddRow("lithology_field_geo", "sys_loc_code", "MW-2", "start_depth", "0", "End_Depth", "9", "sample_matrix_code", "SO");
            DepthGridControl grid = new DepthGridControl { EDGEFormat = Format, Width = 600, Height = 400, DepthWidthPercent = 20 };

            // Only MW-1 is passed, so the MW-2 interval from 0 to 9 must get no label. The labels
            // expected are those with start_depth 0 and 2.
            grid.RefreshForm(new List<DepthGridControl.FormatSection> { section }, "MW-1");

            Assert.AreEqual(text, section.ToString());
            Assert.IsTrue(grid.DataPresent);
            CollectionAssert.AreEquivalent(new[] { "0", "2" }, grid.Controls.OfType<DepthGridControl.SectionLabel>().Select(l => l.Row["start_depth"]));
        }
    }
}
