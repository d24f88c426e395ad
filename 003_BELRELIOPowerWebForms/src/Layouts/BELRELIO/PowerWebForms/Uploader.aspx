<%@ Page Language="C#" Inherits="BELRELIO.PowerWebForms.Uploader" %>
<!DOCTYPE html>
<html>
<head><title>PowerWebForms upload</title></head>
<body>
  <form id="form1" runat="server" enctype="multipart/form-data">
    <asp:Label ID="lbl_Message" runat="server" />
  </form>
</body>
</html>
