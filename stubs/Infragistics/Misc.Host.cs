// Stand-in for the Infragistics editors, misc controls, tool tips and print preview used by the format's tabs
// (Infragistics.Win.UltraWinEditors, .Misc, .UltraWinToolTip, .Printing), on the matching Windows Forms controls.
using System;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win
{
	public enum DropDownStyle { Default, DropDown, DropDownList }
	public enum EmbeddableElementDisplayStyle { Default, Standard, Office2007, Office, VisualStudio2005, WindowsVista, Office2010, Office2013 }

	public partial class FontData
	{
		/// <summary>Bold as the designer writes it ("True", "False" or "Default").</summary>
		public string BoldAsString
		{
			get { return Bold.ToString(); }
			set { Bold = string.IsNullOrEmpty(value) ? DefaultableBoolean.Default : (DefaultableBoolean)Enum.Parse(typeof(DefaultableBoolean), value, true); }
		}

		public float SizeInPoints { get; set; }
	}
}

namespace Infragistics.Win.UltraWinEditors
{
	public partial class UltraComboEditor : ISupportInitialize
	{
		public event CancelEventHandler BeforeDropDown;

		public EmbeddableElementDisplayStyle DisplayStyle { get; set; }

		public Appearance Appearance { get; set; }

		public ValueList ValueList => _valueList ?? (_valueList = new ValueList());

		private ValueList _valueList;

		public new Infragistics.Win.DropDownStyle DropDownStyle
		{
			get { return base.DropDownStyle == ComboBoxStyle.DropDownList ? Infragistics.Win.DropDownStyle.DropDownList : Infragistics.Win.DropDownStyle.DropDown; }
			set { base.DropDownStyle = value == Infragistics.Win.DropDownStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown; }
		}

		private ValueListItem[] AllItems => Items.Concat(_valueList == null ? Enumerable.Empty<ValueListItem>() : _valueList.ValueListItems).ToArray();

		/// <summary>The data value of the item whose text is shown; the text itself when no item matches; null when empty.</summary>
		public object Value
		{
			get
			{
				ValueListItem item = AllItems.FirstOrDefault(i => i.DisplayText == Text);
				return item != null ? item.DataValue : Text.Length == 0 ? null : Text;
			}
			set
			{
				ValueListItem item = AllItems.FirstOrDefault(i => Equals(i.DataValue, value) || (i.DataValue != null && value != null && i.DataValue.ToString() == value.ToString()));
				ShowText(item != null ? item.DisplayText : value == null || value == DBNull.Value ? string.Empty : value.ToString());
			}
		}

		public new int SelectedIndex
		{
			get { return Array.FindIndex(AllItems, i => i.DisplayText == Text); }
			set { ShowText(value < 0 ? string.Empty : AllItems[value].DisplayText); }
		}

		public new ValueListItem SelectedItem
		{
			get { return AllItems.FirstOrDefault(i => i.DisplayText == Text); }
			set { ShowText(value == null ? string.Empty : value.DisplayText); }
		}

		/// <summary>Shows a text (listed first, so that a drop-down list can show it).</summary>
		private void ShowText(string text)
		{
			if (base.DropDownStyle == ComboBoxStyle.DropDownList)
			{
				if (text.Length > 0 && !base.Items.Contains(text))
					base.Items.Add(text);
				base.SelectedIndex = text.Length == 0 ? -1 : base.Items.IndexOf(text);
			}
			else
				Text = text;
		}

		protected override void OnSelectedIndexChanged(EventArgs e)
		{
			base.OnSelectedIndexChanged(e);
			if (base.DropDownStyle == ComboBoxStyle.DropDownList)
				OnTextChanged(e);
		}

		protected override void OnMouseDown(MouseEventArgs e)
		{
			CancelEventArgs args = new CancelEventArgs();
			BeforeDropDown?.Invoke(this, args);
			if (!args.Cancel)
				base.OnMouseDown(e);
		}

		/// <summary>Lists the value list's items after the editor's own items when the list drops down.</summary>
		protected override void OnCreateControl()
		{
			base.OnCreateControl();
			DropDown += (s, e) =>
			{
				foreach (ValueListItem item in _valueList?.ValueListItems ?? Enumerable.Empty<ValueListItem>())
					if (!base.Items.Contains(item.DisplayText))
						base.Items.Add(item.DisplayText);
			};
		}

		public void BeginInit() { }

		public void EndInit() { }
	}

	public partial class UltraTextEditor
	{
		public Appearance Appearance { get; set; }

		public object Value
		{
			get { return Text.Length == 0 ? null : Text; }
			set { Text = value == null || value == DBNull.Value ? string.Empty : value.ToString(); }
		}
	}
}

namespace Infragistics.Win.Misc
{
	public enum GroupBoxViewStyle { Default, Standard, Office2003, Office2007, VisualStudio2005, Office }

	public partial class UltraLabel : ISupportInitialize
	{
		private Appearance _appearance;

		public DefaultableBoolean UseOsThemes { get; set; }

		/// <summary>The label's appearance; its bold font is applied when set.</summary>
		public Appearance Appearance
		{
			get { return _appearance; }
			set
			{
				_appearance = value;
				if (value?.FontData.Bold == DefaultableBoolean.True)
					Font = new System.Drawing.Font(Font, System.Drawing.FontStyle.Bold);
			}
		}

		public void BeginInit() { }

		public void EndInit() { }
	}

	public partial class UltraPanel
	{
		public UltraPanel()
		{
			ClientArea = new Panel { Dock = DockStyle.Fill };
			Controls.Add(ClientArea);
		}

		/// <summary>The panel's client area, where its child controls go.</summary>
		public Panel ClientArea { get; }

		public Appearance Appearance { get; set; }
	}

	public partial class UltraGroupBox : GroupBox, ISupportInitialize
	{
		public GroupBoxViewStyle ViewStyle { get; set; }

		public Appearance ContentAreaAppearance { get; set; }

		public void BeginInit() { }

		public void EndInit() { }
	}
}

namespace Infragistics.Win.UltraWinToolTip
{
	public partial class UltraToolTipManager : Component
	{
		public UltraToolTipManager()
		{
		}

		public UltraToolTipManager(IContainer container)
		{
			container?.Add(this);
		}

		public Control ContainingControl { get; set; }
	}
}

namespace Infragistics.Win.Printing
{
	/// <summary>A Windows Forms print preview of the document.</summary>
	public partial class UltraPrintPreviewDialog : PrintPreviewDialog
	{
		public UltraPrintPreviewDialog()
		{
		}

		public UltraPrintPreviewDialog(IContainer container)
		{
			container?.Add(this);
		}
	}
}
