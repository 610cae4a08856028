// Stand-in for the host interface of a tab that takes sensor readings (SyreRa.EDGE.IReceiverSensorData).
namespace SyreRa.EDGE
{
	public partial interface IReceiverSensorData
	{
		bool IsValidToReceiveSensorData(ref string notReadyReasonMessage);
		void ReceiveSensorDataEntry(ref SensorDataEntry sde);
	}
}
