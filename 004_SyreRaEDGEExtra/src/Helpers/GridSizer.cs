/*
 * Adds up the pixel height an UltraGrid needs to show its first band's header, its column headers
 * and its visible top-level rows. AutoSizeGrid writes that total into the grid's Height, while
 * GetGridSize returns the same sum without resizing. Both switch a shown group-by box to compact
 * style, and neither counts that box or child bands in the total. Example: a 20-pixel band header,
 * 18-pixel column headers and three visible 20-pixel rows give 98.
 */
using Infragistics.Win.UltraWinGrid;
using System.Windows.Forms;

namespace SyreRa.EDGE.Extra.Helpers
{
    public class GridSizer
    {
       /// <summary>
       /// A hidden row, or one with no visible index such as a row under a collapsed parent, adds
       /// 0; otherwise the row adds its own height.
       /// </summary>
       static private int GetRowHeight(UltraGrid ultraGrid, UltraGridRow row)
        {
            int rowHeight = 0;

            if (!row.Hidden && row.VisibleIndex != -1)
            {
                rowHeight = rowHeight + row.Height;
            }

            return rowHeight;
        }

      
        /// <summary>
        /// Adds inter-band spacing and the band and column headers only when the child band has
        /// rows, then adds each visible row's height.
        /// </summary>
        static private int GetBandHeight(UltraGrid ultraGrid, UltraGridChildBand band)
        {
            int bandHeight = 0;

            if (band.Rows.All.Length > 0)
            {
                bandHeight = bandHeight + ultraGrid.DisplayLayout.Bands.Layout.InterBandSpacing;

                if (band.Band.HeaderVisible)
                {
                    bandHeight = bandHeight + band.Band.Header.Height;
                }               

                if (band.Band.ColHeadersVisible)
                {
                    int largestColumnHeight = GetLargestColumnHeight(band.Band);

                    bandHeight = bandHeight + largestColumnHeight;
                }
            }

            foreach (UltraGridRow row in band.Rows.All)
            {
                bandHeight = bandHeight + GetRowHeight(ultraGrid, row);
            }

            return bandHeight;
        }

        /// <summary>
        /// Tallest resolved column header height in the band, or 0 when the band has no columns.
        /// </summary>
        static private int GetLargestColumnHeight(UltraGridBand band)
        {
            int largestColumnHeight = 0;

            foreach (UltraGridColumn column in band.Columns)
            {
                if (column.Header.SizeResolved.Height > largestColumnHeight)
                {
                    largestColumnHeight = column.Header.SizeResolved.Height;
                }
            }

            return largestColumnHeight;
        }

        static public void AutoSizeGrid(UltraGrid ultraGrid)
        {
            // Starts from 0 and adds each part straight onto Height, so the grid ends at the
            // summed size.
            ultraGrid.Height = 0;

            if (!ultraGrid.DisplayLayout.GroupByBox.Hidden)
            {
                ultraGrid.DisplayLayout.GroupByBox.Style = GroupByBoxStyle.Compact;
            }

            UltraGridBand band = ultraGrid.DisplayLayout.Bands[0];

            if (band.HeaderVisible)
            {
                ultraGrid.Height = ultraGrid.Height + ultraGrid.DisplayLayout.Bands[0].Header.Height;
            }

            if (band.ColHeadersVisible)
            {
                int largestColumnHeight = GetLargestColumnHeight(band);

                ultraGrid.Height = ultraGrid.Height + largestColumnHeight;
            }

            // Only top-level rows are walked; child rows are not measured here.
            foreach (UltraGridRow row in ultraGrid.Rows)
            {
                ultraGrid.Height = ultraGrid.Height + GetRowHeight(ultraGrid, row);
            }

            
        }

        /// <summary>
        /// Gives the same sum as AutoSizeGrid without touching Height, though a visible group-by
        /// box is still set to compact.
        /// </summary>
        static public int GetGridSize(UltraGrid ultraGrid)
        {
            int size = 0;
            if (!ultraGrid.DisplayLayout.GroupByBox.Hidden)
            {
                ultraGrid.DisplayLayout.GroupByBox.Style = GroupByBoxStyle.Compact;
            }

            UltraGridBand band = ultraGrid.DisplayLayout.Bands[0];

            if (band.HeaderVisible)
            {
                size = size + ultraGrid.DisplayLayout.Bands[0].Header.Height;
            }

            if (band.ColHeadersVisible)
            {
                int largestColumnHeight = GetLargestColumnHeight(band);

                size = size + largestColumnHeight;
            }

            foreach (UltraGridRow row in ultraGrid.Rows)
            {
                size = size + GetRowHeight(ultraGrid, row);
            }

            return size;
        }
    }
}
