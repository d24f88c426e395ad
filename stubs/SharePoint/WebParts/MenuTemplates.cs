// Stand-in for SharePoint's menu templates (Microsoft.SharePoint.WebControls.MenuItemTemplate, SubMenuTemplate,
// FeatureMenuTemplate): the items of a list's drop-down menus, rendered as SharePoint renders them, as ie:menuitem
// elements that its menu script shows; a FeatureMenuTemplate holds the controls (ControlAssembly/ControlClass) of the
// custom actions that the features active on the site collection declare for its location and group.
using System;
using System.Linq;
using System.Web.UI;
using System.Xml.Linq;
using Microsoft.SharePoint.Administration;

namespace Microsoft.SharePoint.WebControls
{
    /// <summary>One item of a menu: its text, title, description and icon; the script runs when it is chosen.</summary>
    public partial class MenuItemTemplate : Control
    {
        public string Text { get; set; }

        public string Title { get; set; }

        public string Description { get; set; }

        public string ImageUrl { get; set; }

        public string ClientOnClickScript { get; set; }

        protected override void Render(HtmlTextWriter writer)
        {
            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID);
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "option");
            writer.AddAttribute("iconSrc", ImageUrl ?? "");
            writer.AddAttribute("onMenuClick", ClientOnClickScript ?? "");
            writer.AddAttribute("text", Text ?? "");
            writer.AddAttribute(HtmlTextWriterAttribute.Title, Title ?? "");
            writer.AddAttribute("description", Description ?? "");
            writer.RenderBeginTag("ie:menuitem");
            writer.RenderEndTag();
        }
    }

    /// <summary>An item that opens a sub menu holding the items added to its controls.</summary>
    public partial class SubMenuTemplate : Control
    {
        public string Text { get; set; }

        public string Description { get; set; }

        public string ImageUrl { get; set; }

        protected override void Render(HtmlTextWriter writer)
        {
            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID);
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "submenu");
            writer.AddAttribute("iconSrc", ImageUrl ?? "");
            writer.AddAttribute("text", Text ?? "");
            writer.AddAttribute("description", Description ?? "");
            writer.RenderBeginTag("ie:menuitem");
            RenderChildren(writer);
            writer.RenderEndTag();
        }
    }

    /// <summary>The custom actions of a menu (e.g. Location Microsoft.SharePoint.StandardMenu, GroupId ActionsMenu) that
    /// active features declare with a control class, in Sequence order.</summary>
    public partial class FeatureMenuTemplate : Control
    {
        public string Location { get; set; }

        public string GroupId { get; set; }

        protected override void CreateChildControls()
        {
            foreach (XElement action in SPFeatureDefinition.CustomActions(SPContext.Current.Site)
                .Where(a => FarmStore.Attr(a, "Location") == Location && FarmStore.Attr(a, "GroupId") == GroupId && FarmStore.Attr(a, "ControlClass") != "")
                .OrderBy(a => int.TryParse(FarmStore.Attr(a, "Sequence"), out int sequence) ? sequence : int.MaxValue))
                Controls.Add((Control)Activator.CreateInstance(Type.GetType(FarmStore.Attr(action, "ControlClass") + ", " + FarmStore.Attr(action, "ControlAssembly"), true)));
        }
    }
}
