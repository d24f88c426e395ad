using System;
using System.Windows.Controls;
using System.Windows.Media;

namespace BELRELIO.PowerForms.Controls
{
    /// <summary>
    /// One colour swatch of the ColorPicker, painted in its Color; Click is raised when the left
    /// mouse button is released on it.
    /// </summary>
    public class ColorPickerItem : Border
    {
        public event EventHandler Click;

        public ColorPickerItem()
        {
            this.MouseLeftButtonUp += (s, e) =>
            {
                if (Click != null)
                    Click(this, e);
            };
        }

        Color _Color;
        public Color Color
        {
            get { return _Color; }
            set
            {
                _Color = value;
                Background = new SolidColorBrush(value);
            }
        }
    }
}
