<%@ Page Language="C#" %>
<%@ Register TagPrefix="SharePoint" Namespace="Microsoft.SharePoint.WebControls" Assembly="Microsoft.SharePoint" %>
<%@ Import Namespace="System.Text" %>
<%@ Import Namespace="System.Web.UI.WebControls.WebParts" %>
<%@ Import Namespace="Microsoft.SharePoint" %>
<%--
  Stand-in for a SharePoint list form page: serve.sh answers with it every .aspx address that is no file. As in
  SharePoint, the address is a form of a list of its web (NewForm.aspx, EditForm.aspx, DispForm.aspx in the list's
  folder, Forms/ for a library, or a content type's own form page), else 404. The page shows the web parts that the farm
  keeps for it (as SPLimitedWebPartManager saved them, with their stored properties; hidden ones not), or the list's own
  form where none is kept; its Actions menu holds the controls of the custom actions that the features active on the
  site collection declare, and its ribbon the groups that they add to its tab. The form page's own values (ID,
  VersionNo, RootFolder, ContentTypeId, Type, PWFCustomizationId, IsDlg, Source) come in its query string.
  Mono's System.Web has no WebPartManager or WebPartZone: the page renders the zone's markup itself, around the parts.
--%>
<script runat="server">
    protected override void OnInit(EventArgs e)
    {
        base.OnInit(e);
        // the request's URL is the form page's address, not this page's (as under SharePoint)
        Context.RewritePath(Request.RawUrl, false);
        SPList list = SPContext.Current.List;
        string path = Uri.UnescapeDataString(new Uri(Request.Url, Request.RawUrl).AbsolutePath);
        string form = list == null ? null : FormOf(list, path);
        if (form == null)
        {
            Response.StatusCode = 404;
            Response.Write("404 NOT FOUND: " + HttpUtility.HtmlEncode(path));
            Response.End();
            return;
        }
        Title = form;

        string tab = "Ribbon." + (form == "DispForm" ? "ListForm.Display" : (list is SPDocumentLibrary ? "DocLibListForm" : "ListForm") + ".Edit");
        string[] groups = form == "DispForm" ? new[] { "Manage", "Actions", "Commit" } : new[] { "Commit", "Clipboard", "Actions", "SpellCheck" };
        var markup = new StringBuilder("<div id=\"" + tab + "\" class=\"ms-cui-tabBody\">");
        foreach (string group in groups)
            markup.Append("<span id=\"" + tab + "." + group + "\" class=\"ms-cui-group\">" + group + "</span>");
        Ribbon.Controls.Add(new LiteralControl(markup.Append("</div>").ToString()));
        Ribbon.MakeTabAvailable(tab);

        using (var manager = SPContext.Current.Web.GetLimitedWebPartManager(path, PersonalizationScope.Shared))
        {
            foreach (WebPart part in manager.WebParts)
                if (!part.Hidden)
                    Zone.Controls.Add(part);
            if (manager.WebParts.Count == 0)
                Zone.Controls.Add(new LiteralControl(ListForm(list, form)));
        }
    }

    /// <summary>NewForm, EditForm or DispForm when the path is that form page of the list, else null.</summary>
    private static string FormOf(SPList list, string path)
    {
        string folder = list.RootFolder.ServerRelativeUrl + (list is SPDocumentLibrary ? "/Forms/" : "/");
        string web = list.ParentWeb.ServerRelativeUrl.TrimEnd('/') + "/";
        foreach (string form in new[] { "NewForm", "EditForm", "DispForm" })
        {
            if (string.Equals(path, folder + form + ".aspx", StringComparison.OrdinalIgnoreCase))
                return form;
            foreach (SPContentType type in list.ContentTypes)
            {
                string url = form == "NewForm" ? type.NewFormUrl : form == "EditForm" ? type.EditFormUrl : type.DisplayFormUrl;
                if (url != "" && string.Equals(path, web + url.TrimStart('/'), StringComparison.OrdinalIgnoreCase))
                    return form;
            }
        }
        return null;
    }

    /// <summary>The list's own form: its fields, with the values of the item ID but on a new form.</summary>
    private string ListForm(SPList list, string form)
    {
        SPListItem item = form == "NewForm" || Request.QueryString["ID"] == null ? null : list.GetItemById(int.Parse(Request.QueryString["ID"]));
        var markup = new StringBuilder("<table id=\"ListFormWebPart\" class=\"ms-formtable\">");
        foreach (SPField field in list.Fields)
            if (!field.Hidden && !field.ReadOnlyField)
                markup.Append("<tr><td class=\"ms-formlabel\">" + HttpUtility.HtmlEncode(field.Title) + "</td><td class=\"ms-formbody\">"
                    + HttpUtility.HtmlEncode(item == null ? "" : Convert.ToString(item[field.InternalName])) + "</td></tr>");
        return markup.Append("</table>").ToString();
    }
</script>
<!DOCTYPE html>
<html>
<head runat="server"><title></title></head>
<body>
<form id="aspnetForm" runat="server">
    <SharePoint:FormDigest runat="server" />
    <div id="s4-ribbonrow"><SharePoint:SPRibbon ID="Ribbon" runat="server" /></div>
    <menu type="ServerMenu" id="ActionsMenu"><SharePoint:FeatureMenuTemplate runat="server" Location="Microsoft.SharePoint.StandardMenu" GroupId="ActionsMenu" /></menu>
    <div id="s4-workspace">
        <div id="MSOZoneCell_WebPartWPQ1" class="ms-webpart-zone" zone="Main">
            <div class="ms-WPBody" id="WebPartWPQ1Body"><asp:PlaceHolder ID="Zone" runat="server" /></div>
        </div>
    </div>
</form>
</body>
</html>
