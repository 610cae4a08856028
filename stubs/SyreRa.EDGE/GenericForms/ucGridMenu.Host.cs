// Stand-in for the host's grid tool bar (SyreRa.EDGE.GenericForms.ucGridMenu): a ToolStrip of grid actions over a proxy.
// An action the owner asked for raises GridMenuAction; the others run on the proxy. The Lite button raises
// LiteActionAddItemsToExport.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinToolbars;
using SyreRa.EDGE.Data;
using SyreRa.EDGE.Forms;

namespace SyreRa.EDGE.GenericForms
{
	public partial class ucGridMenu : UserControl
	{
		public enum GridMenuActions
		{
			TOOL_NewParent,
			TOOL_NewChild,
			TOOL_FilterAll,
			TOOL_FilterResults,
			TOOL_FilterSamples,
			TOOL_NewWaterLevelPurge,
			TOOL_NewReceiverTestData,
			TOOL_CopyToChildren,
			AttachFile,
			FilterToggle,
			AddLine,
			AddLocation
		}

		public delegate void GridMenuActionEventHandler(object sender, GridMenuActions action);

		public delegate void GridMenuActionCustomToolEventHandler(object sender, ToolBase tool);

		public delegate void LiteActionAddItemsToExportEventHandler(object sender);

		private readonly ToolStrip _strip = new ToolStrip { Dock = DockStyle.Fill, GripStyle = ToolStripGripStyle.Hidden };
		private readonly HashSet<GridMenuActions> _raise = new HashSet<GridMenuActions>();
		private readonly ToolStripButton _lite = new ToolStripButton("Add to Lite export") { Visible = false };
		private readonly ToolStripLabel _message = new ToolStripLabel();
		private DataTableProxyMulti _proxy;

		public event GridMenuActionEventHandler GridMenuAction;
		public event GridMenuActionCustomToolEventHandler GridMenuActionCustomTool;
		public event LiteActionAddItemsToExportEventHandler LiteActionAddItemsToExport;

		public ucGridMenu()
		{
			Height = 28;
			foreach (GridMenuActions action in new[] { GridMenuActions.AddLine, GridMenuActions.AttachFile, GridMenuActions.FilterToggle })
			{
				ToolStripButton button = new ToolStripButton(action.ToString()) { Name = action.ToString() };
				button.Click += (s, e) => Run(action);
				_strip.Items.Add(button);
			}
			_lite.Click += (s, e) => LiteActionAddItemsToExport?.Invoke(this);
			_strip.Items.Add(_lite);
			_strip.Items.Add(_message);
			Controls.Add(_strip);
		}

		public void AssignProxyMulti(DataTableProxyMulti proxy) => _proxy = proxy;

		/// <summary>Runs an action: the owner's event when it asked for it, else the proxy's command.</summary>
		public void Run(GridMenuActions action)
		{
			if (_raise.Contains(action))
			{
				GridMenuAction?.Invoke(this, action);
				return;
			}
			if (_proxy == null)
				return;
			switch (action)
			{
				case GridMenuActions.AttachFile:
					_proxy.AttachFile();
					break;
				case GridMenuActions.FilterToggle:
					_proxy.FilteringOnOff();
					break;
				case GridMenuActions.AddLine:
				case GridMenuActions.AddLocation:
				case GridMenuActions.TOOL_NewParent:
					Main main = Main.GetInstance();
					List<DataRow> locations = main.GetLocationChooser().GetSelectedLocations();
					_proxy.AddRows(ref locations, main.GetTaskChooser().GetTaskCode(), "location", true, null);
					break;
			}
		}

		public void AddTool(ToolBase tool, int position)
		{
			ToolStripButton button = new ToolStripButton(tool.SharedPropsInternal.Caption ?? tool.Key) { Name = tool.Key };
			button.Click += (s, e) => GridMenuActionCustomTool?.Invoke(this, tool);
			_strip.Items.Insert(Math.Min(position, _strip.Items.Count), button);
		}

		public void HideTool(GridMenuActions action)
		{
			ToolStripItem item = _strip.Items[action.ToString()];
			if (item != null)
				item.Visible = false;
		}

		public void RaiseEventFor(GridMenuActions action) => _raise.Add(action);

		public void SetToolbarVisibility(bool visible) => _lite.Visible = visible;

		public void SetToolbarMessageInfo(string message) => _message.Text = message;
	}
}
