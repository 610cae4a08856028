// Stand-in for the host's location chooser interface (SyreRa.EDGE.IApplicationComponentLocationChooser): whether the
// chooser limits the tabs to the selected locations.
namespace SyreRa.EDGE
{
	public partial interface IApplicationComponentLocationChooser
	{
		bool FilterBySelection { get; set; }
	}
}
