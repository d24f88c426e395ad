// Stand-in for SharePoint namespaces that the parts import without calling any of their members.
namespace Microsoft.SharePoint.WebControls
{
    internal static class NamespaceMarker { }
}

namespace Microsoft.SharePoint.WebPartPages
{
    internal static class NamespaceMarker { }
}

namespace Microsoft.SharePoint.Administration.Health
{
    internal static class NamespaceMarker { }
}
