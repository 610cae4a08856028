// Stand-in for the Infragistics toolbars (Infragistics.Win.UltraWinToolbars): switching all of a manager's toolbars on or
// off, and a popup menu's checked state.
using System.Linq;

namespace Infragistics.Win.UltraWinToolbars
{
	public partial class UltraToolbarsManager
	{
		private bool _enabled = true;

		public bool Enabled
		{
			get { return _enabled; }
			set
			{
				_enabled = value;
				foreach (UltraToolbarsDockArea area in _dockAreas)
					area.Enabled = value;
			}
		}
	}

	public partial class PopupMenuTool
	{
		public bool Checked { get; set; }
	}
}
