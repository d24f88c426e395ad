<%@ WebService Language="C#" Class="BELRELIO.PowerWebForms.Utilities, BELRELIO.PowerWebForms" %>
