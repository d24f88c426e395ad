<%@ Page Language="C#" Inherits="BELRELIO.PowerWebForms.Designer" %>
<!DOCTYPE html>
<html>
<head><title>BELRELIO PowerWebForms Designer</title></head>
<body style="margin:0">
  <form id="form1" runat="server">
    <object id="pf_Designer" data="data:application/x-silverlight-2," type="application/x-silverlight-2" width="100%" height="100%">
      <param name="source" value="<%= HttpUtility.HtmlAttributeEncode(ConfUrl.TrimEnd('/') + "/BELRELIO PowerForms Binaries/BELRELIO.PowerWebForms.Designer.xap") %>" />
      <param name="initParams" value="<%= HttpUtility.HtmlAttributeEncode("url=" + Uri.EscapeDataString(Url) + ",list=" + Uri.EscapeDataString(List) + ",confUrl=" + Uri.EscapeDataString(ConfUrl) + ",confList=" + Uri.EscapeDataString(ConfList) + ",customizationId=" + Uri.EscapeDataString(CustomizationId) + ",debug=" + Uri.EscapeDataString(Debug) + ",WebServiceUrl=" + Uri.EscapeDataString(WebServiceUrl)) %>" />
    </object>
  </form>
</body>
</html>
