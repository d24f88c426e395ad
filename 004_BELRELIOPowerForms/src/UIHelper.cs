namespace BELRELIO.PowerForms
{
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Input;
    using System.Windows.Media;
    using BELRELIO.PowerForms.Controls;
    using BELRELIO.PowerForms.Lib;

    public static class UIHelper
    {
        /// <summary>
        /// Shows a small menu of links at position. Clicking a link opens its page in a new window
        /// with the link's window options and closes the menu, as does a click beside it. A modal
        /// menu disables parent while it is open.
        /// </summary>
        public static void ShowLinkMenu(DialogWindow parent, Point position, LinkMenuItem[] items, bool modal)
        {
            DialogWindow menu = new DialogWindow();
            StackPanel panel = new StackPanel();

            foreach (LinkMenuItem item in items)
            {
                LinkMenuItem link = item;
                TextBlock text = new TextBlock()
                {
                    Text = link.Text,
                    Margin = new Thickness(4, 2, 4, 2),
                    Foreground = new SolidColorBrush(Colors.Blue),
                    TextDecorations = TextDecorations.Underline,
                    Cursor = Cursors.Hand
                };
                text.MouseLeftButtonUp += (s, e) =>
                {
                    menu.Close();
                    Utils.OpenHtmlWindow(link.Url, "Help", link.WindowOptions);
                };
                panel.Children.Add(text);
            }

            // 20 pixels a link plus the header of the menu window.
            menu.Init(panel, "Help", position, new Size(180, items.Length * 20 + 40));
            menu.ShowFooter = false;
            menu.CloseOnBackgroundClick = true;

            if (modal)
                menu.ShowDialog(parent);
            else
                menu.Show();
        }
    }
}
