/*
 * Lets the user list, create, overwrite and delete stored credentials by name through DataLoader,
 * and pick one name for the host. Each server operation builds a new DataLoader for the Url given
 * to Init, subscribes to its completion event, then starts the call. Errors are shown in an error
 * dialog, and successful saves or deletes reload the name list. Init must run first, since every
 * call uses Url. The chosen name is put in SelectedName before SelectClicked is raised.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Media.Animation;
using BELRELIO.PowerForms.Lib;
using BELRELIO.PowerForms.Controls;
using BELRELIO.PowerForms.Core;

namespace BELRELIO.PowerForms
{
    public partial class ManageCredentialsForm : UserControl
    {
        public ManageCredentialsForm()
        {
            InitializeComponent();
        }
		
		// Public Fields *********************************************************
		
        private string Url = "";
        public string SelectedName = "";
        
        // Public Events *********************************************************
        
        public event EventHandler SelectClicked;
        
        // Public Methods ********************************************************
	    
        public void Init(string url)
        {
            this.Url = url;
            this.LoadNames();
        }
        
        // Private Methods *******************************************************
		     
        private void LoadNames()
        {
            // The list is emptied before the request and is filled only from the
            // StoredCredentialsLoaded handler, so on error it stays empty.
            this.lst_Names.Items.Clear();
            DataLoader loader = new DataLoader(this.Url,"");
            loader.StoredCredentialsLoaded += delegate(object s, StringArrayEventArgs e)
            {
                if (e.Error == null)
                {
                    foreach (string item in e.Result)
                        this.lst_Names.Items.Add(item);
                }
                else
                    DialogWindow.ShowErrorMessageBox(e.Error.Message, "", Localizer.Instance.GetTranslation("Generic_Error"), false);
            };
            loader.GetStoredCredentials();
            // Resets the edit fields to new-entry state on every reload, whatever the load
            // outcome.
            this.bt_New_Click(null,null);
        }
		
        private void lst_Names_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (this.lst_Names.SelectedItem == null)
                return;
            // Only the name is known here, so the other fields are blanked rather than filled. The
            // name box is locked so that a save rewrites this stored name.
            this.txt_Name.Text = this.lst_Names.SelectedItem.ToString();
            this.txt_UserName.Text = "";
            this.txt_Password.Password = "";
            this.txt_Domain.Text = "";
            this.txt_Name.IsEnabled = false;
        }

        private void bt_New_Click(object sender, RoutedEventArgs e)
        {
            this.txt_Name.Text = "";
            this.txt_UserName.Text = "";
            this.txt_Password.Password = "";
            this.txt_Domain.Text = "";
            // With the name box unlocked, the next save uses whatever name is typed.
            this.txt_Name.IsEnabled = true;
        }

        private void bt_Delete_Click(object sender, RoutedEventArgs e)
        {
            if (this.lst_Names.SelectedItem == null)
                return;
            MessageBoxResult result = MessageBox.Show("Are you sure you want to delete the selected item?", "Confirm", MessageBoxButton.OKCancel);
            if (result != MessageBoxResult.OK)
                return;
            DataLoader loader = new DataLoader(this.Url, "");
            loader.StoreCredentialsCompleted += delegate(object s2, BoolEventArgs e2)
            {
                if (e2.Error == null)
                {
                    this.LoadNames();
                }
                else
                    DialogWindow.ShowErrorMessageBox(e2.Error.Message, "", Localizer.Instance.GetTranslation("Generic_Error"), false);
            };
            // Deletion is requested by saving the selected name with an empty user name, password
            // and domain. The list is reloaded on success.
            loader.SaveStoredCredentials(this.lst_Names.SelectedItem.ToString(), "", "", "");
        }

        private void bt_Save_Click(object sender, RoutedEventArgs e)
        {
            DataLoader loader = new DataLoader(this.Url, "");
            loader.StoreCredentialsCompleted += delegate(object s2, BoolEventArgs e2)
            {
                if (e2.Error == null)
                {
                    this.LoadNames();
                }
                else
                    DialogWindow.ShowErrorMessageBox(e2.Error.Message, "", Localizer.Instance.GetTranslation("Generic_Error"), false);
            };
            // The user name is checked after the handler is attached. An empty or whitespace-only
            // value stops here without any server call.
            if (string.IsNullOrEmpty(this.txt_UserName.Text.Trim()))
            {
                MessageBox.Show("You must provide a valid UserName");
                return;
            }
            // The user name is sent trimmed, while the name, password and domain are sent as
            // typed.
            loader.SaveStoredCredentials(this.txt_Name.Text, this.txt_UserName.Text.Trim(), this.txt_Password.Password, this.txt_Domain.Text);
        }

        private void bt_Refresh_Click(object sender, RoutedEventArgs e)
        {
            this.LoadNames();
        }

        private void bt_Select_Click(object sender, RoutedEventArgs e)
        {
            if (this.lst_Names.SelectedItem == null)
                return;
            // Set before the event so the handler can read it.
            this.SelectedName = this.lst_Names.SelectedItem.ToString();
            if (SelectClicked != null)
                SelectClicked(this, null);
        }
    }
}
