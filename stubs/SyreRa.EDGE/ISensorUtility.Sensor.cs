// Stand-in for the host interface of a sensor utility window (SyreRa.EDGE.ISensorUtility), driven by the host's sensor manager.
using System.Windows.Forms;

namespace SyreRa.EDGE
{
	public partial interface ISensorUtility
	{
		void EnableDemoMode();
		void SetReceiver(ref IReceiverSensorData receiver);
		void SetSensor(ref Sensor sensor);
		Form GetForm();
	}
}
