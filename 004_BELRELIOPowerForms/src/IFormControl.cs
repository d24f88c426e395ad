namespace BELRELIO.PowerForms
{
    /// <summary>
    /// A control of the form as form scripts see it.
    /// </summary>
    public interface IFormControl
    {
        string Name { get; }
        string TargetFieldName { get; }
        IInputControl IInputControl { get; }

        void SetValue(object value);
    }
}
