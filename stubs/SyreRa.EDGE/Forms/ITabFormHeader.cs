// Stand-in for the host's tab header interface (SyreRa.EDGE.Forms.ITabFormHeader): a tab that shows a header control.
namespace SyreRa.EDGE.Forms
{
	public partial interface ITabFormHeader
	{
		void SetHeaderControl(ITabFormHeaderControl headerControl);
	}
}
