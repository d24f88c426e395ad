/*
 * Edits a semicolon-delimited list of values, each picked from a fixed set of static choices. Init
 * fills the list from the delimited string and binds the combo to the choices. Selecting a list
 * item shows its value in the combo, and changing the combo writes the value back into that item.
 * The IgnoreChanges flag keeps these two directions apart, so a combo update made by code is not
 * taken for a user edit. On OK the items are joined back into DelimitedString before OKClicked is
 * raised, so the host reads the result in that handler.
 */
using System;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Controls;

using BELRELIO.PowerForms.Lib;

namespace BELRELIO.PowerForms
{
    public partial class DelimitedFixedListDesigner : UserControl
    {
        public DelimitedFixedListDesigner()
        {
            InitializeComponent();
        }

        // Public Fields *********************************************************

        private ObservableCollection<ComboItem> Items = new ObservableCollection<ComboItem>();
        /// <summary>
        /// Holds the result only after OK is clicked; until then it keeps its previous value.
        /// </summary>
        public string DelimitedString = "";

        // Public Events ****************************************************

        public event EventHandler OKClicked;

        public event EventHandler CancelClicked;


        // Public Methods ********************************************************

        public void Init(string parts, string[] staticValues)
        {
            this.cmb_Item.ItemsSource = staticValues;
            this.dataSource = staticValues;
            this.lst_Items.ItemsSource = Items;
            if (!string.IsNullOrEmpty(parts))
            {
                // Each part becomes one item whose Id and Name are both the text, e.g. "A;B" gives
                // items A and B, while an empty segment as in "A;;B" yields an empty-named item.
                string[] ps = parts.Split(new char[] { ';' });
                foreach (string p in ps)
                    Items.Add(new ComboItem { Id = p, Name = p });
            }
            if (Items.Count > 0)
                this.lst_Items.SelectedItem = this.lst_Items.Items[0];
            // Called directly so the combo and buttons match the selection even when it did not
            // change, for instance leaving them cleared and disabled when the list is empty.
            this.lst_Items_SelectionChanged(null, null);
        }

        // ********************************************************************

        private string[] dataSource;
        /// <summary>
        /// True while code sets the combo from the list, so cmb_Item_SelectionChanged does not
        /// write that value back into the item.
        /// </summary>
        private bool IgnoreChanges = false;
        // Private Methods *******************************************************

        private void EnableControls(bool enable)
        {
            this.bt_Delete.IsEnabled = enable;
            this.cmb_Item.IsEnabled = enable;
        }

        private void lst_Items_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            IgnoreChanges = true;
            ComboItem selected = this.lst_Items.SelectedItem as ComboItem;
            if (selected == null)
            {
                this.cmb_Item.SelectedIndex = -1;
                EnableControls(false);
                IgnoreChanges = false;
                return;
            }
            // else
            EnableControls(true);
            Utils.SetComboValue(this.cmb_Item, selected.Name, true, true);
            IgnoreChanges = false;
        }

        private void bt_New_Click(object sender, RoutedEventArgs e)
        {
            string v = "";
            if ((dataSource != null) && (dataSource.Length > 0))
                v = dataSource[0];
            ComboItem item = new ComboItem { Id = v, Name = v };
            this.Items.Add(item);
            this.lst_Items.SelectedItem = item;
        }

        private void bt_Delete_Click(object sender, RoutedEventArgs e)
        {
            if (this.lst_Items.SelectedItem == null)
                return;
            this.Items.Remove(this.lst_Items.SelectedItem as ComboItem);
            if (this.lst_Items.Items.Count > 0)
                this.lst_Items.SelectedItem = this.lst_Items.Items[0];
        }

        private void bt_Cancel_Click(object sender, RoutedEventArgs e)
        {
            if (CancelClicked != null)
                CancelClicked(this, null);
        }

        private void bt_OK_Click(object sender, RoutedEventArgs e)
        {
            this.DelimitedString = "";
            for (int i = 0; i < this.Items.Count; i++)
            {
                // Joins names with ';' to match Init's parsing: items A and B give "A;B", and no
                // items give an empty string.
                if (i > 0)
                    this.DelimitedString += ";";
                this.DelimitedString += this.Items[i].Name;
            }
            if (OKClicked != null)
                OKClicked(this, null);
        }

        private void cmb_Item_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (IgnoreChanges)
                return;
            if (this.lst_Items.SelectedItem == null)
                return;
            ComboItem item = this.lst_Items.SelectedItem as ComboItem;
            item.Name = Utils.GetComboValue(this.cmb_Item);
            // Id is kept equal to Name, as Init and bt_New_Click also set it.
            item.Id = item.Name;
        }

    }

}
