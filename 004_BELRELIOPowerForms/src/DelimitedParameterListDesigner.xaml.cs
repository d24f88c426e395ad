/*
 * Edits a list of parameter/value pairs kept as a string such as "a;1|b;2". Init splits that
 * string into ComboItem entries in an observable collection bound to the list box. Selecting an
 * entry copies it into the two text boxes, and typing there writes back into the selected entry.
 * OK joins the entries back into DelimitedString before raising OKClicked, so a handler can read
 * the result from that field. The IgnoreChanges flag stops the text boxes' own change events from
 * altering an entry while they are being filled.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using BELRELIO.PowerForms.Lib;
using System.Collections.ObjectModel;

namespace BELRELIO.PowerForms
{
    public partial class DelimitedParameterListDesigner : UserControl
    {
        public event EventHandler OKClicked;
        public event EventHandler CancelClicked;

        /// <summary>
        /// The list box shows these entries, and their order is the order OK writes them out in.
        /// </summary>
        private ObservableCollection<ComboItem> Items = new ObservableCollection<ComboItem>();
        public string DelimitedString = "";

        bool IgnoreChanges = false;

        public DelimitedParameterListDesigner()
        {
            InitializeComponent();
        }

        //Initialize the Delimited data and bind it to the listbox
        public void Init(string parts)
        {
            lst_Items.ItemsSource = Items;

            if (!string.IsNullOrEmpty(parts))
            {
                string[] items = parts.Split('|');
                foreach (string item in items)
                {
                    string[] p = item.Split(';');
                    // A segment without exactly one ';', such as "a" or "a;b;c", is skipped.
                    if (p.Length == 2)
                    {
                        Items.Add(new ComboItem() { Id = p[0], Name = p[1] });
                    }
                }
            }

            if (Items.Count > 0)
                lst_Items.SelectedItem = lst_Items.Items[0];

            // Called directly so the text boxes are filled and enabled, or cleared and disabled
            // for an empty list, even when no selection change fires.
            lst_Items_SelectionChanged(null, null);
        }

        //on select listbox item...populate controls with parameter|value
        private void lst_Items_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Setting Text below raises TextChanged, and this flag keeps those events from writing
            // half-filled values into the entry.
            IgnoreChanges = true;
            ComboItem ci = lst_Items.SelectedItem as ComboItem;
            if (ci == null)
            {
                txt_Parameter.Text = "";
                txt_Value.Text = "";
                EnableControls(false);
                IgnoreChanges = false;
                return;
            }
            else
            {
                EnableControls(true);
                txt_Parameter.Text = ci.Id;
                txt_Value.Text = ci.Name;
                IgnoreChanges = false;
            }
        }

        private void EnableControls(bool enable)
        {
            bt_Delete.IsEnabled = enable;
            txt_Parameter.IsEnabled = enable;
            txt_Value.IsEnabled = enable;
        }

        //add a new listbox item...automatic naming
        private void bt_New_Click(object sender, RoutedEventArgs e)
        {
            ComboItem ci = new ComboItem() { Id = DefaultId(), Name = "" };
            Items.Add(ci);
            lst_Items.SelectedItem = ci;
        }

        private void bt_Delete_Click(object sender, RoutedEventArgs e)
        {
            if (lst_Items.SelectedItem == null)
                return;
            Items.Remove(lst_Items.SelectedItem as ComboItem);
            // Selects the first remaining entry, and an empty list is left with no selection.
            if (lst_Items.Items.Count > 0)
                lst_Items.SelectedItem = lst_Items.Items[0];
        }

        private void bt_Cancel_Click(object sender, RoutedEventArgs e)
        {
            if (CancelClicked != null)
                CancelClicked(this, null);
        }

        private void bt_OK_Click(object sender, RoutedEventArgs e)
        {
            DelimitedString = "";

            // Example: entries (a,1) and (b,2) give "a;1|b;2", and an empty list gives "".
            for (int i = 0; i < Items.Count; i++)
            {
                if (i > 0) DelimitedString += "|";
                DelimitedString += Items[i].Id + ";" + Items[i].Name;
            }

            if (OKClicked != null)
                OKClicked(this, null);
        }

        private void TextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (IgnoreChanges)
                return;

            if (lst_Items.SelectedItem == null)
                return;

            ComboItem ci = lst_Items.SelectedItem as ComboItem;
            // Both fields are copied whenever either box changes, so the entry keeps matching the
            // two text boxes.
            ci.Id = txt_Parameter.Text;
            ci.Name = txt_Value.Text;
        }


        //need to make sure we don't add any duplicates
        public string DefaultId()
        {
            // Counts up from 1 to the first free name, so with Parameter1 and Parameter2 taken it
            // returns Parameter3.
            int i = 1;

            while (Items.Any(x => x.Id.Equals("Parameter" + i)))
            {
                i++;
            }
            return String.Format("Parameter{0}", i);
        }
    }
}
