using Infragistics.Win.UltraWinGrid;

namespace SyreRa.EDGE.Extra.Extensions
{
    public static class UltraGridRowExtensions
    {
        /// <summary>
        /// Returns the value of the row's cell in the column with the given key.
        /// </summary>
        public static object GetCellValue(this UltraGridRow row, string columnKey)
        {
            return row.Cells[columnKey].Value;
        }
    }
}
