// Namespaces FieldSampleForm.Updates.cs imports and takes no type from.
namespace EDGE.CustomForms.Models.Enums
{
    internal static partial class NamespaceMarker
    {
    }
}

namespace EDGE.CustomForms.WebApiClient
{
    internal static partial class NamespaceMarker
    {
    }
}

namespace EDGE.CustomForms.WebApi.Dtos.Feature
{
    internal static partial class NamespaceMarker
    {
    }
}
