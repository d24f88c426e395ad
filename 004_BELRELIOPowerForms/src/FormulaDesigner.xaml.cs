/*
 * Provides a WPF user control for editing a formula string. Init fills the formula text box and
 * two combo boxes from the given field names and the template's controls. The insert buttons put
 * either a raw field name or a generated accessor expression at the caret. OK copies the text into
 * the public Formula field and then raises OKClicked, while Cancel raises CancelClicked and leaves
 * Formula as it was.
 */
using System.Windows;
using System.Windows.Controls;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using BELRELIO.PowerForms.Lib;

namespace BELRELIO.PowerForms
{
    public partial class FormulaDesigner : UserControl
    {
        ObservableCollection<ComboItem> Items = new ObservableCollection<ComboItem>();
        public string Formula = "";
        List<string> FieldNames = new List<string>();
        List<ComboItem> FieldValueNames = new List<ComboItem>();

        public FormulaDesigner()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The template is only read when fields is non-null. Field names with no same-named
        /// control still appear in cmb_Field but get no entries in cmb_FieldValue.
        /// </summary>
        public void Init(string formula, string[] fields, FormTemplate template)
        {
            txt_Formula.Text = formula;
            FieldNames.Clear();
            if (fields != null)
                FieldNames.AddRange(fields);

            // ToArray hands the combo a snapshot, so later changes to FieldNames show only after
            // Init runs again.
            this.cmb_Field.ItemsSource = FieldNames.ToArray();

            FieldValueNames.Clear();
            if (fields != null)
            {
                foreach (string fieldName in fields)
                {
                    // Find Field control.
                    FormControl col = template.Controls.Where(a => a.Name == fieldName).FirstOrDefault();
                    if(col != null)
                    {
                        ComboItem Item = new ComboItem();
                        // For a field "Price" this yields form.GetControl("Price").GetValue(),
                        // labelled "Price : Value".
                        Item.Id = "form.GetControl(\"" + fieldName + "\").GetValue()";
                        Item.Name = fieldName + " : Value";
                        FieldValueNames.Add(Item);

                        // Controls with a lookup list get two extra entries, for the value member
                        // and the display member, so each such field contributes three items.
                        if (!string.IsNullOrEmpty(col.Lookup_ListId))
                        {
                            ComboItem Item1 = new ComboItem();
                            Item1.Id = "form.GetControl(\"" + fieldName + "\").GetValue_Value()";
                            Item1.Name = fieldName + " : Value Member";
                            FieldValueNames.Add(Item1);

                            ComboItem Item2 = new ComboItem();
                            Item2.Id = "form.GetControl(\"" + fieldName + "\").GetValue_Name()";
                            Item2.Name = fieldName + " : Display Member";
                            FieldValueNames.Add(Item2);
                        }
                    } 
                }
            }
            
            this.cmb_FieldValue.ItemsSource = FieldValueNames.ToArray();                          // To load ItemsSource (ComboBox) items
            this.cmb_FieldValue.DisplayMemberPath = "Name";
        }

        private void EnableControls(bool enable)
        {
            this.txt_Formula.IsEnabled = enable;
        }

        public event System.EventHandler OKClicked;

        public event System.EventHandler CancelClicked;

        private void bt_Cancel_Click(object sender, RoutedEventArgs e)
        {
            if (CancelClicked != null)
                CancelClicked(this, null);
        }

        private void bt_OK_Click(object sender, RoutedEventArgs e)
        {
            // Formula is refreshed only here, so callers should read it from the OKClicked
            // handler.
            Formula = this.txt_Formula.Text;
            if (OKClicked != null)
                OKClicked(this, null);

        }

        private void bt_AddField_Click(object sender, RoutedEventArgs e)
        {
            if (this.cmb_Field.SelectedItem == null)
                return;

            string field = (string)this.cmb_Field.SelectedItem;

            // Assigning SelectedText replaces any highlighted text, or inserts at the caret when
            // nothing is selected. Focus then returns to the box so typing can continue.
            this.txt_Formula.SelectedText = field;
            this.txt_Formula.Focus();
        }

        private void bt_AddFieldValue_Click(object sender, RoutedEventArgs e)
        {
            if (this.cmb_FieldValue.SelectedItem != null)
            {
                ComboItem Item = this.cmb_FieldValue.SelectedItem as ComboItem;

                // The Id, not the display Name, is what goes into the formula.
                this.txt_Formula.SelectedText = Item.Id;
                this.txt_Formula.Focus();
            }

        }

    }
}
