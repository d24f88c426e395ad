<%@ Page Language="C#" Inherits="BELRELIO.PowerWebForms.Form" %>
<%@ Register TagPrefix="SharePoint" Namespace="Microsoft.SharePoint.WebControls" Assembly="Microsoft.SharePoint" %>
<!DOCTYPE html>
<html>
<head><title>PowerWebForms</title></head>
<body>
  <form id="form1" runat="server" enctype="multipart/form-data">
    <SharePoint:FormDigest runat="server" />
    <div id="div_PF_Main" runat="server"></div>
    <div id="pf_Error"><%= ErrorMessage %></div>
  </form>
  <script type="text/javascript">
    var PF_ROOT_FOLDER = "<%= HttpUtility.JavaScriptStringEncode(RootFolder ?? "") %>";
    var PF_VERSION_NO = "<%= VersionNo %>";
    var PF_IS_NEW_FOLDER = <%= IsNewFolder ?? "false" %>;
    var PF_CONTENT_TYPE_ID = "<%= HttpUtility.JavaScriptStringEncode(ContentTypeId ?? "") %>";
    var PF_CUSTOMIZATION = <%= CUSTOMIZATION ?? "null" %>;
  </script>
</body>
</html>
