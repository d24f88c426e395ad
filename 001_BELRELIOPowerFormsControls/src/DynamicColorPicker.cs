using System;
using System.Windows.Media;
using System.Windows.Shapes;

namespace BELRELIO.PowerForms.Controls
{
    /// <summary>
    /// A ColorPickerButton that shows its SelectedColor and takes the colour picked in its popup;
    /// SelectedColorChanged is raised when the user picks one.
    /// </summary>
    public class DynamicColorPicker : ColorPickerButton
    {
        Rectangle _Swatch = new Rectangle() { Width = 40, Height = 14 };
        Color _SelectedColor;

        public event EventHandler SelectedColorChanged;

        public DynamicColorPicker()
            : base()
        {
            this.Content = _Swatch;
            this.SelectedColor = Colors.Transparent;
            this.ColorSelected += (s, c) =>
            {
                SelectedColor = c;
                if (SelectedColorChanged != null)
                    SelectedColorChanged(this, null);
            };
        }

        public Color SelectedColor
        {
            get { return _SelectedColor; }
            set
            {
                _SelectedColor = value;
                _Swatch.Fill = new SolidColorBrush(value);
            }
        }
    }
}
