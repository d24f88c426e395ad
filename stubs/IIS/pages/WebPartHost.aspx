<%@ Page Language="C#" %>
<%@ Register TagPrefix="SharePoint" Namespace="Microsoft.SharePoint.WebControls" Assembly="Microsoft.SharePoint" %>
<%@ Import Namespace="System.ComponentModel" %>
<%@ Import Namespace="System.Text" %>
<%@ Import Namespace="Microsoft.SharePoint" %>
<%@ Import Namespace="BELRELIO.PowerWebForms.WebParts" %>
<%--
  Stand-in for a SharePoint list form page (NewForm.aspx, EditForm.aspx, DispForm.aspx) holding the PowerWebForms web
  part, as the setup registers it. Query string:
    List      the form's list in the web of this URL (its id or title); an unknown list answers 404 as SharePoint does
    Form      NewForm, EditForm or DispForm (default DispForm): the ribbon tab of the form
    ListName, ListSiteURL, DisplayMode, HideExistingRibbon, OpenDesignMode, ExcludeColumns, IFrameMode, ShowHTMLOutput,
    Width, Height    the web part's properties, as its tool pane sets them
    CustomAction=1   also places CustomAction_RegisterDisplayForm in the list's Actions menu
  and the form page's own values (ID, VersionNo, RootFolder, ContentTypeId, Type, PWFCustomizationId, IsDlg, Source).
  Mono's System.Web has no WebPartManager or WebPartZone: the page renders the zone's markup itself, around the part.
--%>
<script runat="server">
    protected override void OnInit(EventArgs e)
    {
        base.OnInit(e);
        SPList list = null;
        try
        {
            list = SPContext.Current.List;
        }
        catch (ArgumentException failure)
        {
            Response.StatusCode = 404;
            Response.Write(HttpUtility.HtmlEncode(failure.Message));
            Response.End();
            return;
        }

        string form = Request.QueryString["Form"] ?? "DispForm";
        string tab = "Ribbon." + (list is SPDocumentLibrary ? "DocLibListForm" : "ListForm") + "." + (form == "DispForm" ? "Display" : "Edit");
        string[] groups = form == "DispForm" ? new[] { "Manage", "Actions", "Commit" } : new[] { "Commit", "Clipboard", "Actions", "SpellCheck" };
        var markup = new StringBuilder("<div id=\"" + tab + "\" class=\"ms-cui-tabBody\">");
        foreach (string group in groups)
            markup.Append("<span id=\"" + tab + "." + group + "\" class=\"ms-cui-group\">" + group + "</span>");
        Ribbon.Controls.Add(new LiteralControl(markup.Append("</div>").ToString()));

        var part = new HTMLPowerFormsWebPart { ID = "WebPartWPQ1" };
        foreach (PropertyDescriptor property in TypeDescriptor.GetProperties(part))
        {
            string value = Request.QueryString[property.Name];
            var browsable = property.Attributes[typeof(System.Web.UI.WebControls.WebParts.WebBrowsableAttribute)] as System.Web.UI.WebControls.WebParts.WebBrowsableAttribute;
            if (value != null && browsable != null && browsable.Browsable)
                property.SetValue(part, property.Converter.ConvertFromInvariantString(value));
        }
        if (Request.QueryString["Width"] != null) part.Width = Unit.Parse(Request.QueryString["Width"]);
        if (Request.QueryString["Height"] != null) part.Height = Unit.Parse(Request.QueryString["Height"]);
        Zone.Controls.Add(part);

        if (Request.QueryString["CustomAction"] == "1")
            Actions.Controls.Add(new CustomAction_RegisterDisplayForm());
    }
</script>
<!DOCTYPE html>
<html>
<head><title><%= HttpUtility.HtmlEncode(Request.QueryString["Form"] ?? "DispForm") %></title></head>
<body>
<form id="aspnetForm" runat="server">
    <div id="s4-ribbonrow"><SharePoint:SPRibbon ID="Ribbon" runat="server" /></div>
    <menu type="ServerMenu" id="ActionsMenu"><asp:PlaceHolder ID="Actions" runat="server" /></menu>
    <div id="s4-workspace">
        <div id="MSOZoneCell_WebPartWPQ1" class="ms-webpart-zone" zone="Main">
            <div class="ms-WPBody" id="WebPartWPQ1Body"><asp:PlaceHolder ID="Zone" runat="server" /></div>
        </div>
    </div>
</form>
</body>
</html>
