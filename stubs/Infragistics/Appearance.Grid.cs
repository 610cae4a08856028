// Stand-in for Infragistics.Win (appearances, value lists and their enums), built on plain Windows Forms types.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;

namespace Infragistics.Win
{
	/// <summary>
	/// Keeps appearance settings and value lists as plain objects: setting BackColor, ForeColor,
	/// TextHAlign or any FontData flag invokes the Changed callback so an owner can redraw,
	/// FontData.Apply folds the bold, italic and underline flags into a font, and ValueList maps
	/// stored values to shown texts by a linear search.
	/// </summary>
	public enum DefaultableBoolean { Default, True, False }
	public enum UIElementBorderStyle { Default, None, Solid, Dotted, Dashed, Inset, Raised, InsetSoft, RaisedSoft, Etched, Rounded1, Rounded4, WindowsVista }
	public enum GradientStyle { Default, None, Vertical, Horizontal, BackwardDiagonal, ForwardDiagonal, Elliptical, Rectangular, Circular, VerticalBump, HorizontalBump, GlassTop20, GlassTop37, GlassTop50 }
	public enum GradientAlignment { Default, Element, Client, Form, Container }
	public enum TextTrimming { Default, None, Character, Word, EllipsisCharacter, EllipsisWord, EllipsisPath }
	public enum HeaderStyle { Default, Standard, WindowsXPCommand, XPThemed, WindowsVista, Office2007 }
	public enum HAlign { Default, Left, Center, Right }
	public enum VAlign { Default, Top, Middle, Bottom }

	public partial class FontData
	{
		internal Action Changed;
		private DefaultableBoolean _bold, _italic, _underline;
		public DefaultableBoolean Bold { get { return _bold; } set { _bold = value; Changed?.Invoke(); } }
		public DefaultableBoolean Italic { get { return _italic; } set { _italic = value; Changed?.Invoke(); } }
		public DefaultableBoolean Underline { get { return _underline; } set { _underline = value; Changed?.Invoke(); } }

		internal Font Apply(Font font)
		{
			FontStyle style = font.Style;
			if (_bold != DefaultableBoolean.Default) style = _bold == DefaultableBoolean.True ? style | FontStyle.Bold : style & ~FontStyle.Bold;
			if (_italic != DefaultableBoolean.Default) style = _italic == DefaultableBoolean.True ? style | FontStyle.Italic : style & ~FontStyle.Italic;
			if (_underline != DefaultableBoolean.Default) style = _underline == DefaultableBoolean.True ? style | FontStyle.Underline : style & ~FontStyle.Underline;
			return style == font.Style ? font : new Font(font, style);
		}
	}

	public partial class Appearance
	{
		internal Action Changed;
		private Color _backColor = Color.Empty, _foreColor = Color.Empty;
		private FontData _fontData;
		private HAlign _textHAlign;

		public Appearance() { }
		public Appearance(string key) { Key = key; }

		public string Key { get; set; }
		public Color BackColor { get { return _backColor; } set { _backColor = value; Changed?.Invoke(); } }
		public Color ForeColor { get { return _foreColor; } set { _foreColor = value; Changed?.Invoke(); } }
		public Color BackColor2 { get; set; }
		public Color BorderColor { get; set; }
		public GradientStyle BackGradientStyle { get; set; }
		public GradientAlignment BackGradientAlignment { get; set; }
		public TextTrimming TextTrimming { get; set; }
		public VAlign TextVAlign { get; set; }
		public HAlign TextHAlign { get { return _textHAlign; } set { _textHAlign = value; Changed?.Invoke(); } }

		public string TextHAlignAsString
		{
			get { return _textHAlign.ToString(); }
			set { TextHAlign = (HAlign)Enum.Parse(typeof(HAlign), value, true); }
		}

		public FontData FontData
		{
			get
			{
				if (_fontData == null)
					_fontData = new FontData { Changed = () => Changed?.Invoke() };
				return _fontData;
			}
		}

		internal bool HasFont => _fontData != null;
	}

	/// <summary>What a column's drop-down offers: pairs of stored value and shown text.</summary>
	public partial interface IValueList
	{
		string GetText(object dataValue, ref int index);
		object GetValue(string text, ref int index);
		string[] GetTexts();
	}

	public partial class ValueListItem
	{
		public ValueListItem(object dataValue, string displayText) { DataValue = dataValue; DisplayText = displayText; }
		public object DataValue { get; set; }
		public string DisplayText { get; set; }
		public override string ToString() => DisplayText;
	}

	public partial class ValueListItemsCollection : IEnumerable<ValueListItem>
	{
		private readonly List<ValueListItem> _items = new List<ValueListItem>();
		public int Count => _items.Count;
		public ValueListItem this[int index] => _items[index];

		public ValueListItem Add(object dataValue, string displayText)
		{
			ValueListItem item = new ValueListItem(dataValue, displayText);
			_items.Add(item);
			return item;
		}

		public ValueListItem Add(object dataValue) => Add(dataValue, dataValue == null ? "" : dataValue.ToString());
		public void Clear() => _items.Clear();
		public IEnumerator<ValueListItem> GetEnumerator() => _items.GetEnumerator();
		IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
	}

	public partial class ValueList : IValueList
	{
		public ValueList() { }
		public ValueList(int key) { }

		public ValueListItemsCollection ValueListItems { get; } = new ValueListItemsCollection();

		public string GetText(object dataValue, ref int index)
		{
			for (index = 0; index < ValueListItems.Count; index++)
				if (SameValue(ValueListItems[index].DataValue, dataValue))
					return ValueListItems[index].DisplayText;
			index = -1;
			return null;
		}

		public object GetValue(string text, ref int index)
		{
			for (index = 0; index < ValueListItems.Count; index++)
				if (string.Equals(ValueListItems[index].DisplayText, text, StringComparison.CurrentCultureIgnoreCase))
					return ValueListItems[index].DataValue;
			index = -1;
			return null;
		}

		public string[] GetTexts()
		{
			string[] texts = new string[ValueListItems.Count];
			for (int i = 0; i < texts.Length; i++)
				texts[i] = ValueListItems[i].DisplayText ?? "";
			return texts;
		}

		/// <summary>Null and DBNull are the same empty value; otherwise equal values, or equal texts for values of different types.</summary>
		internal static bool SameValue(object a, object b)
		{
			bool aEmpty = a == null || a is DBNull, bEmpty = b == null || b is DBNull;
			if (aEmpty || bEmpty)
				return aEmpty && bEmpty;
			return a.Equals(b) || (a.GetType() != b.GetType() && a.ToString() == b.ToString());
		}
	}
}
