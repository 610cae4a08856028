// Stand-in for the Infragistics status bar (Infragistics.Win.UltraWinStatusBar), on a Windows Forms StatusStrip: each
// panel is a label, or a progress bar for the Progress style, found by its key.
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinStatusBar
{
	public enum PanelStyle { Text, Progress }

	public partial class UltraStatusBar : StatusStrip, ISupportInitialize
	{
		public UltraStatusBar()
		{
			Panels = new UltraStatusPanelsCollection(this);
		}

		public UltraStatusPanelsCollection Panels { get; }

		public void BeginInit()
		{
		}

		public void EndInit()
		{
		}
	}

	public partial class UltraStatusPanelsCollection
	{
		private readonly UltraStatusBar _bar;
		private readonly List<UltraStatusPanel> _panels = new List<UltraStatusPanel>();

		public UltraStatusPanelsCollection(UltraStatusBar bar)
		{
			_bar = bar;
		}

		public UltraStatusPanel this[string key] => _panels.First(p => p.Key == key);

		public void AddRange(UltraStatusPanel[] panels)
		{
			_panels.AddRange(panels);
			// The strip takes each panel's label or progress bar as its Style is now; setting
			// Style later changes which item Text and Visible reach, but not which one is shown,
			// unlike Infragistics.
			_bar.Items.AddRange(panels.Select(p => p.Item).ToArray());
		}
	}

	public partial class UltraStatusPanel
	{
		private readonly ToolStripStatusLabel _label = new ToolStripStatusLabel { AutoSize = false, TextAlign = System.Drawing.ContentAlignment.MiddleLeft };
		private readonly ToolStripProgressBar _progress = new ToolStripProgressBar();

		public string Key { get; set; }

		public PanelStyle Style { get; set; }

		public ProgressBarInfo ProgressBarInfo => new ProgressBarInfo(_progress);

		internal ToolStripItem Item => Style == PanelStyle.Progress ? (ToolStripItem)_progress : _label;

		public int Width
		{
			get { return Item.Width; }
			set { _label.Width = value; _progress.Width = value; }
		}

		public bool Visible
		{
			get { return Item.Visible; }
			set { Item.Visible = value; }
		}

		public string Text
		{
			get { return Item.Text; }
			set { Item.Text = value; }
		}
	}

	public partial class ProgressBarInfo
	{
		private readonly ToolStripProgressBar _progress;

		internal ProgressBarInfo(ToolStripProgressBar progress)
		{
			_progress = progress;
		}

		public int Value
		{
			get { return _progress.Value; }
			set { _progress.Value = value; }
		}
	}
}
