/*
 * Lists four value kinds with implicit values 0 to 3, Text through Boolean.
 */
using System;

namespace BELRELIO.PowerForms
{
    public enum FormControlValueType
    {
        Text,
        Number,
        DateTime,
        Boolean
    }
}
