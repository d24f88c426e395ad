/*
 * Names the kinds of value a form control holds: text, number, date-time, true/false.
 */
using System;

namespace BELRELIO.PowerWebForms
{
    public enum FormControlValueType
    {
        Text,
        Number,
        DateTime,
        Boolean
    }
}
