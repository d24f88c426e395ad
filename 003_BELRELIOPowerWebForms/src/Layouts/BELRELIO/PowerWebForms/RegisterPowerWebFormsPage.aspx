<%@ Page Language="C#" Inherits="BELRELIO.PowerWebForms.Setup.RegisterPowerWebFormsPage, BELRELIO.PowerWebForms.Registration" %>
