/*
 * Holds the value constraints for a form control: a value type, a numeric minimum and maximum, and
 * a decimal place count, which start as Text and -1.
 */
using System;
using System.Windows;
using System.Windows.Controls;

using BELRELIO.PowerForms.Lib;

namespace BELRELIO.PowerForms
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
