/*
 * Init binds Items to lst_Items and fills it from a ';'-split string. Picking an entry copies its
 * name into txt_Item, typing there renames the selected entry, and New and Delete add and remove
 * entries. OK joins the names back into DelimitedString, then raises OKClicked; Cancel leaves
 * DelimitedString untouched.
 */
using System;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Controls;

namespace BELRELIO.PowerForms
{
    /// <summary>
    /// Edits a ';'-separated list of free text values, one list entry per value.
    /// </summary>
    public partial class DelimitedListDesigner : UserControl
    {
        public DelimitedListDesigner()
        {
            InitializeComponent();
        }

        private ObservableCollection<ComboItem> Items = new ObservableCollection<ComboItem>();
        private string DefaultValue = "";
        private bool IgnoreChanges = false;
        /// <summary>
        /// Init does not set this, so it stays empty until OK fills it.
        /// </summary>
        public string DelimitedString = "";

        public event EventHandler OKClicked;

        public event EventHandler CancelClicked;

        /// <summary>
        /// Splits parts on ';' into entries; New adds an entry holding defaultValue.
        /// </summary>
        public void Init(string parts, string defaultValue)
        {
            DefaultValue = defaultValue ?? "";
            this.lst_Items.ItemsSource = Items;
            if (!string.IsNullOrEmpty(parts))
            {
                // Every ';' starts an entry, so "a;;b" gives three entries, the middle one empty.
                foreach (string p in parts.Split(new char[] { ';' }))
                    Items.Add(new ComboItem { Id = p, Name = p });
            }
            if (Items.Count > 0)
                this.lst_Items.SelectedItem = Items[0];
            // Also called directly because with no entries nothing gets selected and no selection
            // change fires; the text box and Delete then start disabled.
            this.lst_Items_SelectionChanged(null, null);
        }

        private void lst_Items_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Showing the selected value in the box must not write it back into the item.
            IgnoreChanges = true;
            ComboItem selected = this.lst_Items.SelectedItem as ComboItem;
            this.bt_Delete.IsEnabled = selected != null;
            this.txt_Item.IsEnabled = selected != null;
            this.txt_Item.Text = selected == null ? "" : selected.Name;
            IgnoreChanges = false;
        }

        private void txt_Item_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (IgnoreChanges)
                return;
            ComboItem item = this.lst_Items.SelectedItem as ComboItem;
            if (item == null)
                return;
            item.Name = this.txt_Item.Text;
            // Id follows the name, so each entry's stored value and shown text stay equal.
            item.Id = item.Name;
        }

        private void bt_New_Click(object sender, RoutedEventArgs e)
        {
            // Selecting the new entry puts its text in the box at once for editing.
            ComboItem item = new ComboItem { Id = DefaultValue, Name = DefaultValue };
            this.Items.Add(item);
            this.lst_Items.SelectedItem = item;
        }

        private void bt_Delete_Click(object sender, RoutedEventArgs e)
        {
            if (this.lst_Items.SelectedItem == null)
                return;
            this.Items.Remove(this.lst_Items.SelectedItem as ComboItem);
            // After a removal the first remaining entry is selected, so editing goes on with an
            // existing entry.
            if (this.Items.Count > 0)
                this.lst_Items.SelectedItem = this.Items[0];
        }

        private void bt_OK_Click(object sender, RoutedEventArgs e)
        {
            // Joined with ';' so the result splits back into the same entries.
            string[] names = new string[this.Items.Count];
            // Names are taken in list order. A name typed with ';' in it comes back as several
            // entries the next time Init splits the string.
            for (int i = 0; i < this.Items.Count; i++)
                names[i] = this.Items[i].Name;
            this.DelimitedString = string.Join(";", names);
            if (OKClicked != null)
                OKClicked(this, null);
        }

        private void bt_Cancel_Click(object sender, RoutedEventArgs e)
        {
            if (CancelClicked != null)
                CancelClicked(this, null);
        }
    }
}
