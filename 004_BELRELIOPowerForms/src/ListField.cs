namespace BELRELIO.PowerForms
{
    /// <summary>
    /// A field of the form's list: internal name, display name and data type.
    /// </summary>
    public class ListField
    {
        public string FieldName { get; set; }
        public string DisplayName { get; set; }
        public string Type { get; set; }
    }
}
