using System;

namespace BELRELIO.PowerWebForms
{
    /// <summary>
    /// The type a ConfigurationProperty value is stored and read back as.
    /// </summary>
    public enum SerializeAsValues
    {
        TypeOfString,
        TypeOfInt,
        TypeOfDouble,
        TypeOfDecimal,
        TypeOfDateTime,
        TypeOfBool,
        TypeOfStringArray,
        TypeOfDoubleArray
    }
}
