<%@ Page Language="C#" Inherits="BELRELIO.PowerWebForms.Helper" %>
