<%@ WebService Language="C#" Class="BELRELIO.PowerWebForms.DataServices, BELRELIO.PowerWebForms" %>
