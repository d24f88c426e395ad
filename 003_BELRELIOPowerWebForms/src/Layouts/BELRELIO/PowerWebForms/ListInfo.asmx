<%@ WebService Language="C#" Class="BELRELIO.PowerWebForms.ListInfo, BELRELIO.PowerWebForms" %>
