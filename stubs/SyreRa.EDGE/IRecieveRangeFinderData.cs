// Stand-in for the host interface of a tab that takes range finder readings (SyreRa.EDGE.IRecieveRangeFinderData).
namespace SyreRa.EDGE
{
	public partial interface IRecieveRangeFinderData
	{
		void DisplayData(string scannedValue);
	}
}
