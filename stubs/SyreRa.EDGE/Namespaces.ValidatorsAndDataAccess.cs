// Stand-in for host namespaces the custom forms import and take no type from (SyreRa.EDGE.Validators, .DTO,
// .ReadOnly, .DataAccess, .Resources).
namespace SyreRa.EDGE.Validators
{
	internal static partial class NamespaceMarker
	{
	}
}

namespace SyreRa.EDGE.DTO
{
	internal static partial class NamespaceMarker
	{
	}
}

namespace SyreRa.EDGE.ReadOnly
{
	internal static partial class NamespaceMarker
	{
	}
}

namespace SyreRa.EDGE.DataAccess
{
	internal static partial class NamespaceMarker
	{
	}
}

namespace SyreRa.EDGE.Resources
{
	internal static partial class NamespaceMarker
	{
	}
}
