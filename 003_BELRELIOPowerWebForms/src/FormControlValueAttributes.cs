/*
 * Holds a form control's value rules: a value type, numeric minimum and maximum, and decimal
 * places, defaulting to Text and -1 places.
 */
using System;

namespace BELRELIO.PowerWebForms
{
    public class FormControlValueAttributes
    {
        public FormControlValueType ValueType { get; set; }
        public double MinValue { get; set; }
        public double MaxValue { get; set; }
        public int NumberOfDecimalPlaces { get; set; }

        public FormControlValueAttributes()
        {
            ValueType = FormControlValueType.Text;
            NumberOfDecimalPlaces = -1;
        }
    }
}
