// Stand-in for the host's configuration-tool interface (SyreRa.EDGE.IEdgeConfigTool): the tools menu creates the tool and calls Execute.
namespace SyreRa.EDGE
{
	public partial interface IEdgeConfigTool
	{
		bool Execute();
	}
}
