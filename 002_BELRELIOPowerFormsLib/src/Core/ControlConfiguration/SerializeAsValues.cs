namespace BELRELIO.PowerForms.Core.ControlConfiguration
{
    /// <summary>
    /// The type a ConfigurationProperty value is stored and read back as; the order is the
    /// server's, whose SerializeAs texts SerializationHelper maps to these values.
    /// </summary>
    public enum SerializeAsValues
    {
        String,
        Int,
        Double,
        Decimal,
        DateTime,
        Boolean,
        StringArray,
        DoubleArray
    }
}
