// Stand-in for the host's small task chooser (SyreRa.EDGE.ucTaskChooserMini) as the custom forms reach it through
// Main.GetTaskChooser(): the event raised when a task is chosen.
using System;

namespace SyreRa.EDGE
{
	public partial interface ucTaskChooserMini
	{
		event EventHandler AfterTaskSelected;
	}
}

namespace SyreRa.EDGE.Forms
{
	public partial class ucTaskChooser : ucTaskChooserMini
	{
	}
}
