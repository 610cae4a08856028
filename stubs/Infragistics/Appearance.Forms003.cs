// Stand-in for Infragistics.Win appearances and value lists: the image settings of an appearance, and value list items
// added by value alone or several at once.
using System.Drawing;

namespace Infragistics.Win
{
	public partial class Appearance
	{
		public Image Image { get; set; }
		public HAlign ImageHAlign { get; set; }
		public VAlign ImageVAlign { get; set; }
		public string TextVAlignAsString { get; set; }
		public Alpha ThemedElementAlpha { get; set; }
	}

	public partial class ValueListItem
	{
		public ValueListItem(object dataValue) : this(dataValue, dataValue == null ? "" : dataValue.ToString()) { }
	}

	public partial class ValueListItemsCollection
	{
		public void AddRange(ValueListItem[] items) => _items.AddRange(items);
	}
}
