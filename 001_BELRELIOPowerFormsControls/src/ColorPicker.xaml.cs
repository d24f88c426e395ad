/*
 * Turns a click on a ColorPickerItem into a selected-value change carrying that item's color,
 * raised through the SelectionContainer base.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Media;
using System.Windows.Media.Animation;

namespace BELRELIO.PowerForms.Controls
{
    public partial class ColorPicker : SelectionContainer
    {
        public ColorPicker()
        {
            // Required to initialize variables
            InitializeComponent();
        }

        private void ColorPickerItem_Click(object sender, EventArgs e)
        {
            // The sender must be a ColorPickerItem, since the as-cast yields null for anything
            // else.
            ColorPickerItem _cp = sender as ColorPickerItem;
            OnSelectedValueChanged(new SelectedValueChangedEventArgs(_cp.Color));
        }
    }
}
