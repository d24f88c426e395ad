/*
 * Wraps a single button in a user control. Callers can set its caption, and its click is re-raised
 * as ButtonClicked with this control as sender and null event args.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Media.Animation;

namespace BELRELIO.PowerForms
{
    public partial class GroupButton : UserControl
    {
        public event EventHandler ButtonClicked;
        public GroupButton()
        {
            InitializeComponent();
        }

        public void SetText(string txt) {
            this.bt_Button.Content = txt;
        }

        private void bt_Button_Click(object sender, RoutedEventArgs e)
        {
            if (this.ButtonClicked != null) {
                this.ButtonClicked(this, null);
            }
        }
    }
}
