namespace BELRELIO.PowerForms
{
    using System.Collections.Generic;

    /// <summary>
    /// A group of the toolbox; Tag identifies the group ("ADD", "CONTROLS", "NEW").
    /// </summary>
    public class ToolboxGroup
    {
        private List<ToolboxItem> _Items = new List<ToolboxItem>();

        public string Name { get; set; }
        public string DisplayName { get; set; }
        public string Tag { get; set; }

        public List<ToolboxItem> Items
        {
            get { return _Items; }
        }
    }
}
