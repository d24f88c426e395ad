namespace BELRELIO.PowerForms.Core
{
    /// <summary>
    /// One name/value pair: a field of a list item, a web service parameter or header, an icon or
    /// a translation of a form template.
    /// </summary>
    public class FieldValue
    {
        public string Name { get; set; }
        public string Value { get; set; }

        public FieldValue()
        {
        }

        public FieldValue(string name, string value)
        {
            this.Name = name;
            this.Value = value;
        }
    }
}
