using System;
using System.Windows.Controls;

namespace BELRELIO.PowerForms.Controls
{
    /// <summary>
    /// Base of the pickers shown in a popup: a derived picker reports the value the user chose
    /// through SelectedValueChanged.
    /// </summary>
    public class SelectionContainer : UserControl
    {
        public event EventHandler<SelectedValueChangedEventArgs> SelectedValueChanged;

        protected void OnSelectedValueChanged(SelectedValueChangedEventArgs e)
        {
            if (SelectedValueChanged != null)
                SelectedValueChanged(this, e);
        }
    }
}
