namespace BELRELIO.PowerWebForms
{
    public partial class Designer
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
    }
}
