namespace BELRELIO.PowerForms
{
    /// <summary>
    /// An entry of a toolbox group: either a control type to add or an existing control.
    /// </summary>
    public class ToolboxItem
    {
        public string Name { get; set; }
        public string ControlType { get; set; }
        public FormControl Control { get; set; }
    }
}
