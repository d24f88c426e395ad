namespace BELRELIO.PowerForms
{
    /// <summary>
    /// The current user as form scripts see it.
    /// </summary>
    public class UserInfo
    {
        public string ID { get; set; }
        public string LoginName { get; set; }
        public string FullName { get; set; }
        public string Email { get; set; }
    }
}
