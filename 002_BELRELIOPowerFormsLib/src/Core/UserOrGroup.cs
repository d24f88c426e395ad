namespace BELRELIO.PowerForms.Core
{
    /// <summary>
    /// A user or group of a site, as the server's LoadPeopleAndGroups returns it.
    /// </summary>
    public class UserOrGroup
    {
        public int ID { get; set; }
        public bool IsGroup { get; set; }
        public string Name { get; set; }
        public string LoginName { get; set; }
        public string Email { get; set; }
        public bool IsSiteAdmin { get; set; }
        public string Type { get; set; }
    }
}
