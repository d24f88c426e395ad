<%@ WebService Language="C#" Class="BELRELIO.PowerWebForms.Users, BELRELIO.PowerWebForms" %>
