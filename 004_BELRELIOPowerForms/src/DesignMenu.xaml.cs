/*
 * Turns left mouse clicks on two menu items into the RunTimeDesignClicked and
 * AdvancedDesignClicked events, so a host can react to the chosen design mode without handling
 * mouse input itself.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media.Animation;
using BELRELIO.PowerForms.Controls;
using System.Windows.Browser;

namespace BELRELIO.PowerForms
{
    public partial class DesignMenu : UserControl
    {
        public event EventHandler RunTimeDesignClicked;
        public event EventHandler AdvancedDesignClicked;

        public DesignMenu()
        {
            InitializeComponent();
        }

        private void mnu_RunTimeDesign_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // Raising is skipped when no handler is subscribed; the sender is this menu and the
            // event args are null, so handlers must not read them.
            if (RunTimeDesignClicked != null)
            {
                RunTimeDesignClicked(this, null);
            }
        }

        private void mnu_AdvancedDesign_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // Same pattern as the run-time item: null check first, then raise with null args.
            if (AdvancedDesignClicked != null)
            {
                AdvancedDesignClicked(this, null);
            }
        }
    }
}
