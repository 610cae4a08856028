// Stand-in for the host's main window (SyreRa.EDGE.Forms.Main): what the configuration tool calls (tab names, reopening
// the format, the EDP options dialog, the user settings).
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace SyreRa.EDGE.Forms
{
	public partial class Main
	{
		public partial class EdpOptions : Form
		{
			public EdpOptions()
			{
				Text = "EDP Options";
				Controls.Add(new PropertyGrid { Dock = DockStyle.Fill, SelectedObject = GeneralOptions });
			}
		}

		/// <summary>The names of the format's tabs.</summary>
		public IEnumerable<string> GetTabNames()
		{
			return _tabs.Select(t => t.Name);
		}

		/// <summary>
		/// Opens the current format again from its files (with its tabs and the open EDD), so changed settings, schema and
		/// enumerations take effect; without force, a format whose EDD has unsaved changes stays as it is.
		/// </summary>
		public void ReopenFormat(bool force)
		{
			if (!force && _format.Edd.HasChanges())
				return;
			string eddFile = _eddFile;
			OpenFormat(_format.Edd.Filename);
			if (eddFile != null)
				OpenEdd(eddFile);
			else
				NewEdd();
		}

		/// <summary>The user settings (SyreRa.Common.CurrentUser) are read from settings.xml on every call, so nothing is cached here.</summary>
		public void RefreshCurrentUser()
		{
		}
	}
}
