// Stand-in for SharePoint's ribbon control (Microsoft.SharePoint.WebControls.SPRibbon): the page's ribbon renders the
// tabs and groups its page declares inside it, then, for each tab made available, the groups that the ribbon custom
// actions (CommandUIDefinition) of the features active on the site collection add to it; the controls that others add
// with RegisterDataExtension show inside the element of the location they were registered for, and nowhere when no
// active feature defines it.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Xml;
using System.Xml.Linq;
using Microsoft.SharePoint.Administration;

namespace Microsoft.SharePoint.WebControls
{
    [ParseChildren(false)]
    public partial class SPRibbon : WebControl
    {
        private readonly List<KeyValuePair<string, XmlNode>> extensions = new List<KeyValuePair<string, XmlNode>>();
        private readonly List<string> tabs = new List<string>();

        public SPRibbon() : base(HtmlTextWriterTag.Div) { }

        /// <summary>The ribbon of the page, or null when the page has none.</summary>
        public static SPRibbon GetCurrent(Page page)
        {
            return page == null ? null : page.Items[typeof(SPRibbon)] as SPRibbon;
        }

        protected override void OnInit(EventArgs e)
        {
            Page.Items[typeof(SPRibbon)] = this;
            base.OnInit(e);
        }

        /// <summary>Adds the ribbon XML node (a control such as Button) at the location, e.g. "&lt;group&gt;.Controls._children".</summary>
        public void RegisterDataExtension(XmlNode xmlNode, string xpath)
        {
            extensions.Add(new KeyValuePair<string, XmlNode>(xpath, xmlNode));
        }

        /// <summary>Shows the tab, e.g. Ribbon.ListForm.Display, with the groups that active features add to it.</summary>
        public void MakeTabAvailable(string tabId)
        {
            tabs.Add(tabId);
        }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "ms-cui-ribbon");
            base.AddAttributesToRender(writer);
        }

        /// <summary>The page's own tabs and groups, then the groups that active features define for its tabs, with the
        /// extension controls of each location in Sequence order.</summary>
        protected override void RenderContents(HtmlTextWriter writer)
        {
            writer.Write("<div class=\"ms-cui-topBar1\"></div><div class=\"ms-cui-topBar2\"></div>");
            base.RenderContents(writer);
            ILookup<string, XmlNode> controls = extensions.ToLookup(e => e.Key.EndsWith("._children") ? e.Key.Substring(0, e.Key.Length - "._children".Length) : e.Key, e => e.Value);
            IEnumerable<XElement> definitions = SPContext.Current == null ? Enumerable.Empty<XElement>() : SPFeatureDefinition.CustomActions(SPContext.Current.Site)
                .Where(a => FarmStore.Attr(a, "Location").StartsWith("CommandUI.Ribbon")).Descendants().Where(d => d.Name.LocalName == "CommandUIDefinition");
            foreach (XElement definition in definitions.Where(d => tabs.Any(t => FarmStore.Attr(d, "Location") == t + ".Groups._children")))
                foreach (XElement element in definition.Elements())
                    RenderDefinition(writer, element, controls);
        }

        /// <summary>A ribbon element that a feature defines (Group, Controls, FlyoutAnchor, Menu, …) with its label, the
        /// elements inside it and the extension controls registered for its id.</summary>
        private static void RenderDefinition(HtmlTextWriter writer, XElement element, ILookup<string, XmlNode> controls)
        {
            string id = FarmStore.Attr(element, "Id");
            writer.AddAttribute(HtmlTextWriterAttribute.Id, id);
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "ms-cui-" + element.Name.LocalName.ToLowerInvariant());
            writer.RenderBeginTag(HtmlTextWriterTag.Span);
            writer.WriteEncodedText(FarmStore.Attr(element, "Title", FarmStore.Attr(element, "LabelText")));
            foreach (XElement child in element.Elements())
                RenderDefinition(writer, child, controls);
            foreach (XmlNode node in controls[id].OrderBy(n => Sequence(n)))
                RenderControl(writer, node);
            writer.RenderEndTag();
        }

        private static int Sequence(XmlNode node)
        {
            int sequence;
            return int.TryParse(Attribute(node, "Sequence"), out sequence) ? sequence : int.MaxValue;
        }

        private static string Attribute(XmlNode node, string name)
        {
            XmlAttribute attribute = node.Attributes == null ? null : node.Attributes[name];
            return attribute == null ? "" : attribute.Value;
        }

        /// <summary>A ribbon control as its large button: image and label, the tool tip as title, the command it raises.</summary>
        private static void RenderControl(HtmlTextWriter writer, XmlNode node)
        {
            writer.AddAttribute(HtmlTextWriterAttribute.Id, Attribute(node, "ID"));
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "ms-cui-ctl-large");
            writer.AddAttribute(HtmlTextWriterAttribute.Title, Attribute(node, "ToolTipTitle") + ": " + Attribute(node, "ToolTipDescription"));
            writer.AddAttribute("data-type", node.Name);
            writer.AddAttribute("data-command", Attribute(node, "Command"));
            writer.AddAttribute("data-menuitemid", Attribute(node, "MenuItemId"));
            writer.AddAttribute(HtmlTextWriterAttribute.Href, "javascript:;");
            writer.RenderBeginTag(HtmlTextWriterTag.A);
            if (Attribute(node, "Image32by32") != "")
            {
                writer.AddAttribute(HtmlTextWriterAttribute.Src, Attribute(node, "Image32by32"));
                writer.AddAttribute(HtmlTextWriterAttribute.Alt, "");
                writer.RenderBeginTag(HtmlTextWriterTag.Img);
                writer.RenderEndTag();
            }
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "ms-cui-ctl-largelabel");
            writer.RenderBeginTag(HtmlTextWriterTag.Span);
            writer.WriteEncodedText(Attribute(node, "LabelText"));
            writer.RenderEndTag();
            writer.RenderEndTag();
        }
    }
}
