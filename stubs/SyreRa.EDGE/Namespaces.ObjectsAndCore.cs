// Stand-in for host namespaces the custom forms import and take no type from (SyreRa.EDGE.Objects, .Structures.COC,
// .BindingClasses, .Utils, .Core.*); SyreRa.EDGE.Objects.EDGE2.Sample is named only in a using alias.
namespace SyreRa.EDGE.Objects
{
	internal static partial class NamespaceMarker
	{
	}
}

namespace SyreRa.EDGE.Objects.EDGE2
{
	public partial class Sample
	{
	}
}

namespace SyreRa.EDGE.Structures.COC
{
	internal static partial class NamespaceMarker
	{
	}
}

namespace SyreRa.EDGE.BindingClasses
{
	internal static partial class NamespaceMarker
	{
	}
}

namespace SyreRa.EDGE.Utils
{
	internal static partial class NamespaceMarker
	{
	}
}

namespace SyreRa.EDGE.Core.WarningSuppression
{
	internal static partial class NamespaceMarker
	{
	}
}

namespace SyreRa.EDGE.Core.Interfaces
{
	internal static partial class NamespaceMarker
	{
	}
}
