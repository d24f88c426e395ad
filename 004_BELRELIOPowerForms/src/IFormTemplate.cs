namespace BELRELIO.PowerForms
{
    /// <summary>
    /// A form template as form scripts see it.
    /// </summary>
    public interface IFormTemplate : Core.IFormTemplate
    {
        IFormControl GetControl(string name);
    }
}
