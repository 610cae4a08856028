// Stand-in for the Infragistics grid combo (Infragistics.Win.UltraWinGrid.UltraCombo), built on a Windows Forms ComboBox
// inside a grid base: the list is the first column of the bound rows (or the bound strings), listed when it drops down;
// a drop-down list shows a text set before that as its one item until then.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
	public partial class UltraCombo : UltraGridBase
	{
		private readonly ComboBox _combo = new ComboBox { Dock = DockStyle.Fill };

		public event CancelEventHandler BeforeDropDown;

		public UltraCombo()
		{
			Height = _combo.Height;
			_combo.TextChanged += (s, e) => OnTextChanged(e);
			_combo.DropDown += (s, e) => FillList();
			Controls.Add(_combo);
		}

		public override string Text
		{
			get { return _combo.Text; }
			set
			{
				if (_combo.DropDownStyle == ComboBoxStyle.DropDownList && !string.IsNullOrEmpty(value) && !_combo.Items.Contains(value))
					_combo.Items.Add(value);
				_combo.Text = value;
			}
		}

		public int DropDownWidth
		{
			get { return _combo.DropDownWidth; }
			set { if (value > 0) _combo.DropDownWidth = value; }
		}

		public UltraComboStyle DropDownStyle
		{
			get { return _combo.DropDownStyle == ComboBoxStyle.DropDownList ? UltraComboStyle.DropDownList : UltraComboStyle.DropDown; }
			set { _combo.DropDownStyle = value == UltraComboStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown; }
		}

		private void FillList()
		{
			CancelEventArgs args = new CancelEventArgs();
			BeforeDropDown?.Invoke(this, args);
			if (args.Cancel)
				return;
			string text = _combo.Text;
			IEnumerable<string> items = DataSource is IEnumerable<string> strings
				? strings
				: Rows.Cast<UltraGridRow>().Where(r => r.Band.Columns.Count > 0).Select(r => Convert.ToString(r.Cells[0].Value));
			_combo.Items.Clear();
			_combo.Items.AddRange(items.Cast<object>().ToArray());
			_combo.Text = text;
		}
	}
}
