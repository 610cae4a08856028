// Stand-in for the Infragistics expandable group box (Infragistics.Win.Misc.UltraExpandableGroupBox and its panel),
// built on a Windows Forms GroupBox: a click on the caption collapses the box to its caption or expands it to ExpandedSize.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
	public partial class UltraExpandableGroupBoxPanel : System.Windows.Forms.Panel
	{
		public UltraExpandableGroupBoxPanel()
		{
			Dock = DockStyle.Fill;
		}
	}

	public partial class UltraExpandableGroupBox : GroupBox, ISupportInitialize
	{
		private bool _expanded = true;
		private Size _expandedSize;

		public event EventHandler ExpandedStateChanged;

		public Appearance Appearance { get; set; } = new Appearance();

		public Appearance HeaderAppearance { get; set; } = new Appearance();

		/// <summary>The panel that holds the box's content (the first panel added, or a new one).</summary>
		public UltraExpandableGroupBoxPanel Panel
		{
			get
			{
				UltraExpandableGroupBoxPanel panel = Controls.OfType<UltraExpandableGroupBoxPanel>().FirstOrDefault();
				if (panel == null)
				{
					panel = new UltraExpandableGroupBoxPanel();
					Controls.Add(panel);
				}
				return panel;
			}
		}

		public Size ExpandedSize
		{
			get { return _expandedSize.IsEmpty ? Size : _expandedSize; }
			set
			{
				_expandedSize = value;
				if (_expanded)
					Size = value;
			}
		}

		public bool Expanded
		{
			get { return _expanded; }
			set
			{
				if (_expanded == value)
					return;
				if (_expanded)
					_expandedSize = Size;
				_expanded = value;
				Size = value ? ExpandedSize : new Size(Width, Font.Height + 8);
				foreach (Control c in Controls)
					c.Visible = value;
				ExpandedStateChanged?.Invoke(this, EventArgs.Empty);
			}
		}

		public void BeginInit() { }
		public void EndInit() { }

		protected override void OnMouseClick(MouseEventArgs e)
		{
			base.OnMouseClick(e);
			if (e.Y < Font.Height + 4)
				Expanded = !Expanded;
		}
	}
}
