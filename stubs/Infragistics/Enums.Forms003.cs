// Stand-in for Infragistics enumerations the custom forms' controls set (Infragistics.Win and UltraWinGrid).
namespace Infragistics.Win
{
	public enum UIElementButtonStyle { Default, Borderless, Button, Button3D, Flat, FlatBorderless, PopupBorderless, Office2003ToolbarButton, Office2007RibbonButton, WindowsVistaButton }
	public enum Alpha { Default, UseAlphaLevel, Opaque, Transparent }
	public enum CheckStyle { None, CheckBox, Check }
	public enum EditorWithComboValueSource { Default, CheckedItems, SelectedItem }
}

namespace Infragistics.Win.UltraWinGrid
{
	public enum UltraComboStyle { Default, DropDown, DropDownList }
	public enum ViewStyle { Default, SingleBand, MultiBand }
}
