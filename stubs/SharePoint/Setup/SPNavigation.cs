// Stand-in for SharePoint's site navigation (Microsoft.SharePoint.Navigation): a web's top link bar is its
// Navigation/TopNavigationBar/Node Title Url elements; UseShared is the web's UseSharedNavigation attribute
// (a sub-site shares its parent's bar unless set otherwise, a root web never does).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.SharePoint.Navigation
{
    public partial class SPNavigation
    {
        private readonly SPWeb web;

        internal SPNavigation(SPWeb web) { this.web = web; }

        public bool UseShared
        {
            // UseShared is read-only in this stub; SharePoint's SPNavigation.UseShared can also be
            // set.
            get { return !web.IsRootWeb && FarmStore.Attr(web.Element, "UseSharedNavigation", "TRUE").ToUpperInvariant() == "TRUE"; }
        }

        public SPNavigationNodeCollection TopNavigationBar { get { return new SPNavigationNodeCollection(web); } }
    }

    public partial class SPNavigationNode
    {
        public SPNavigationNode(string title, string url)
        {
            Title = title;
            Url = url;
        }

        /// <summary>
        /// Title and Url cannot be changed here, unlike SharePoint, where both can be set and saved
        /// with Update.
        /// </summary>
        public string Title { get; private set; }

        public string Url { get; private set; }
    }

    public partial class SPNavigationNodeCollection : IEnumerable
    {
        private readonly SPWeb web;

        internal SPNavigationNodeCollection(SPWeb web) { this.web = web; }

        private IEnumerable<XElement> Nodes { get { return web.Element.Elements("Navigation").Elements("TopNavigationBar").Elements("Node"); } }

        public int Count { get { return Nodes.Count(); } }

        public SPNavigationNode AddAsLast(SPNavigationNode node)
        {
            lock (FarmStore.Sync)
            {
                FarmStore.Child(FarmStore.Child(web.Element, "Navigation"), "TopNavigationBar").Add(new XElement("Node", new XAttribute("Title", node.Title), new XAttribute("Url", node.Url)));
                FarmStore.Save();
                return new SPNavigationNode(node.Title, node.Url);
            }
        }

        public IEnumerator GetEnumerator()
        {
            return Nodes.Select(n => new SPNavigationNode(FarmStore.Attr(n, "Title"), FarmStore.Attr(n, "Url"))).ToList().GetEnumerator();
        }
    }
}
