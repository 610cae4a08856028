// Stand-in: data-engine namespaces that callers name only in usings; one type each makes them exist.
namespace SyreRa.EDP.ReferenceData { internal static partial class NamespaceMarker { } }
namespace SyreRa.EDP.DataElements { internal static partial class NamespaceMarker { } }
namespace SyreRa.EDP.EarthCore { internal static partial class NamespaceMarker { } }
namespace SyreRa.EDP.Exceptions { internal static partial class NamespaceMarker { } }
namespace SyreRa.EDP.Ink { internal static partial class NamespaceMarker { } }
namespace SyreRa.EDP.Helpers { internal static partial class NamespaceMarker { } }
