// Stand-in for the host's tab interface (SyreRa.EDGE.Forms.ITabForm): the members a format handler calls.
namespace SyreRa.EDGE.Forms
{
	public partial interface ITabForm
	{
		void Handler_BeforeEddOpen(object sender, EventArgsEdd e);

		void Handler_AfterEddOpen(object sender, EventArgsEdd e);
	}
}
