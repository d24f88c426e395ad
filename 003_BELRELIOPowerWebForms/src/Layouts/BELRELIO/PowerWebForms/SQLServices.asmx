<%@ WebService Language="C#" Class="BELRELIO.PowerWebForms.SQLServices, BELRELIO.PowerWebForms" %>
