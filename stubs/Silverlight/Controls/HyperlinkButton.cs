// Stand-in for Silverlight's HyperlinkButton: a button drawn as its content in link colour, raising Click.
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Media;

namespace System.Windows.Controls
{
    public class HyperlinkButton : ButtonBase
    {
        public HyperlinkButton()
        {
            Foreground = Brushes.Blue;
            Cursor = Cursors.Hand;
            Template = new ControlTemplate(typeof(HyperlinkButton)) { VisualTree = new FrameworkElementFactory(typeof(ContentPresenter)) };
        }
    }
}
