<%@ Page Language="C#" Inherits="BELRELIO.PowerWebForms.FileController" %>
<!DOCTYPE html>
<html>
<head><title>PowerWebForms files</title></head>
<body>
  <form id="form1" runat="server" enctype="multipart/form-data"></form>
</body>
</html>
