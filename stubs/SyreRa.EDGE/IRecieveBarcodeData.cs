// Stand-in for the host interface of a tab that takes barcode scans (SyreRa.EDGE.IRecieveBarcodeData).
namespace SyreRa.EDGE
{
	public partial interface IRecieveBarcodeData
	{
		void DisplayBarcodeData(string scannedValue);
	}
}
