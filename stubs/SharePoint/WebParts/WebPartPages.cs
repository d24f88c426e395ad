// Stand-in for the attributes of SharePoint's web part framework (Microsoft.SharePoint.WebPartPages) that a web
// part's properties carry: the name shown in the tool pane and where the property's value is stored.
using System;

namespace Microsoft.SharePoint.WebPartPages
{
    public enum Storage { None = 0, Personal = 1, Shared = 2 }

    /// <summary>The name of a web part property in the tool pane.</summary>
    [AttributeUsage(AttributeTargets.Property)]
    public sealed class FriendlyNameAttribute : Attribute
    {
        public FriendlyNameAttribute(string FriendlyName) { }
    }

    /// <summary>Whether a web part property is kept per user, for all users, or not at all.</summary>
    [AttributeUsage(AttributeTargets.Property)]
    public sealed class WebPartStorageAttribute : Attribute
    {
        public WebPartStorageAttribute(Storage storage) { this.Storage = storage; }

        public Storage Storage { get; private set; }
    }
}
