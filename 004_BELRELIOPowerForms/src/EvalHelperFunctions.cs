namespace BELRELIO.PowerForms
{
    /// <summary>
    /// Functions that form scripts and formulas call: the current user and the form's list, read
    /// from the template's list. With no list loaded they give null or "".
    /// </summary>
    public class EvalHelperFunctions
    {
        private DynamicForm Form;
        private FormTemplate Template;

        public EvalHelperFunctions(DynamicForm form, FormTemplate template)
        {
            Form = form;
            Template = template;
        }

        public UserInfo CurrentUser()
        {
            if (Template.MossList == null || Template.MossList.CurrentUser == null)
                return null;

            var user = Template.MossList.CurrentUser;
            return new UserInfo()
            {
                ID = user.ID,
                LoginName = user.LoginName,
                FullName = user.FullName,
                Email = user.Email
            };
        }

        public string ListId()
        {
            return Template.MossList == null ? "" : Template.MossList.ID;
        }

        public string ListName()
        {
            return Template.MossList == null ? "" : Template.MossList.Title;
        }

        public string ListUrl()
        {
            return Template.MossList == null ? "" : Template.MossList.Url;
        }
    }
}
