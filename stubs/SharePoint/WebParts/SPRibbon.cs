// Stand-in for SharePoint's ribbon control (Microsoft.SharePoint.WebControls.SPRibbon): the page's ribbon renders the
// tabs and groups its page declares inside it, followed by the controls that others add with RegisterDataExtension,
// each under the location it was registered for.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Xml;

namespace Microsoft.SharePoint.WebControls
{
    [ParseChildren(false)]
    public partial class SPRibbon : WebControl
    {
        private readonly List<KeyValuePair<string, XmlNode>> extensions = new List<KeyValuePair<string, XmlNode>>();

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

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "ms-cui-ribbon");
            base.AddAttributesToRender(writer);
        }

        /// <summary>The page's own tabs and groups, then per location its extension controls in Sequence order.</summary>
        protected override void RenderContents(HtmlTextWriter writer)
        {
            writer.Write("<div class=\"ms-cui-topBar1\"></div><div class=\"ms-cui-topBar2\"></div>");
            base.RenderContents(writer);
            foreach (IGrouping<string, XmlNode> location in extensions.GroupBy(e => e.Key, e => e.Value))
            {
                string parentId = location.Key.EndsWith("._children") ? location.Key.Substring(0, location.Key.Length - "._children".Length) : location.Key;
                writer.AddAttribute(HtmlTextWriterAttribute.Id, parentId);
                writer.AddAttribute(HtmlTextWriterAttribute.Class, "ms-cui-group");
                writer.RenderBeginTag(HtmlTextWriterTag.Span);
                foreach (XmlNode node in location.OrderBy(n => Sequence(n)))
                    RenderControl(writer, node);
                writer.RenderEndTag();
            }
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
