namespace BELRELIO.PowerForms.Core.ControlConfiguration
{
    /// <summary>
    /// An input control whose extra configuration is described by a property bag.
    /// </summary>
    public interface IPropertyBagProvider
    {
        ConfigurationBag PropertyBag { get; }
    }
}
