/*
 * Result wrappers pair one returned payload (a dashboard design, a string or an array of form
 * templates) with an error message text.
 */
namespace BELRELIO.PowerWebForms
{
    public class DashboardResult
    {
        public Dashboard Design { get; set; }

        public string ErrorMessage { get; set; }
    }

    public class StringResult
    {
        public string Result { get; set; }

        public string ErrorMessage { get; set; }
    }

    public class MultiFormTemplateResult
    {
        public FormTemplate[] Templates { get; set; }

        public string ErrorMessage { get; set; }
    }
}
