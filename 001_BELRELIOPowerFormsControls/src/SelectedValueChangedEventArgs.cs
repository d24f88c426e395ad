/*
 * Carries the value a SelectionContainer reports; Value is fixed when constructed and read-only
 * elsewhere.
 */
using System;

namespace BELRELIO.PowerForms.Controls
{
    public class SelectedValueChangedEventArgs : EventArgs
    {
        public SelectedValueChangedEventArgs(object value)
        {
            this.Value = value;
        }

        public object Value { get; private set; }
    }
}
