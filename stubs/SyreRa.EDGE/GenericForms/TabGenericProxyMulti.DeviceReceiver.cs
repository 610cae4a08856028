// Stand-in for the host's generic tab (SyreRa.EDGE.GenericForms.Forms.TabGenericProxyMulti) as a device plug-in's
// receiver: a scan or range reading goes into the grid's active cell.
using System;

namespace SyreRa.EDGE.GenericForms.Forms
{
	public partial class TabGenericProxyMulti : IRecieveBarcodeData, IRecieveRangeFinderData
	{
		public void DisplayBarcodeData(string scannedValue)
		{
			DisplayData(scannedValue);
		}

		/// <summary>Called from the plug-in's port thread: the value, without its line end, is written on the tab's thread.</summary>
		public void DisplayData(string scannedValue)
		{
			if (InvokeRequired)
			{
				BeginInvoke((Action<string>)DisplayData, scannedValue);
				return;
			}
			if (Grid.ActiveCell != null)
				Grid.ActiveCell.Value = scannedValue.Trim();
		}
	}
}
