// Stand-in for SharePoint's menu templates (Microsoft.SharePoint.WebControls.MenuItemTemplate, SubMenuTemplate): the
// items of a list's drop-down menus, rendered as SharePoint renders them, as ie:menuitem elements that its menu
// script shows.
using System.Web.UI;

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
}
