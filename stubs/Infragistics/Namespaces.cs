// Stand-in for the Infragistics namespace Infragistics.Shared, which the custom forms import and take no type from.
namespace Infragistics.Shared
{
	internal static partial class NamespaceMarker
	{
	}
}
