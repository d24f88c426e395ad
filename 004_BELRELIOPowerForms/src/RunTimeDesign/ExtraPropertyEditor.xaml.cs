/*
 * Edits one ConfigurationProperty in a WPF user control. Init stores the property and shapes the
 * value text box for single- or multi-line strings. SetPropertyFields then copies the property
 * into the name, value, description, required and serialize-as controls, showing the value in a
 * check box, text box or combo box depending on the serialize-as kind and on whether static values
 * exist. Edits flow back the other way: change handlers call GetPropertyFields, which writes every
 * control into the same property object, while the IgnoreChanges flag blocks write-backs during
 * filling.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Collections.Generic;

using BELRELIO.PowerForms.Lib;
using BELRELIO.PowerForms.Controls;
using BELRELIO.PowerForms.Core;
using BELRELIO.PowerForms.Core.ControlConfiguration;
using System.Windows.Controls.Primitives;

namespace BELRELIO.PowerForms.RunTimeDesign
{
    public partial class ExtraPropertyEditor : UserControl
    {
        public ExtraPropertyEditor()
        {
            InitializeComponent();
        }

        public ConfigurationProperty Property { get; set; }

        /// <summary>
        /// True only while SetPropertyFields fills the controls. Without it, the first control it
        /// set would raise a change event and write the other controls' stale contents into
        /// Property before they were updated.
        /// </summary>
        bool IgnoreChanges = false;

        /// <summary>
        /// Accepts null, which clears the fields and makes the value controls read-only or
        /// disabled.
        /// </summary>
        public void Init(ConfigurationProperty prop)
        {
            Property = prop;

            if (Property != null && Property.SerializeAs == SerializeAsValues.String)
            {
                if (Property.Multiline)
                {
                    txt_PropertyValue.AcceptsReturn = true;
                    txt_PropertyValue.VerticalScrollBarVisibility = ScrollBarVisibility.Auto;
                    txt_PropertyValue.TextWrapping = TextWrapping.Wrap;

                    txt_PropertyValue.Height = 70;
                    txt_PropertyValue.Margin = new Thickness(1, 1, 22, 1);

                    bt_EditScript.Visibility = Visibility.Visible;
                }
                else
                {
                    txt_PropertyValue.AcceptsReturn = false;
                    txt_PropertyValue.VerticalScrollBarVisibility = ScrollBarVisibility.Auto;
                    txt_PropertyValue.TextWrapping = TextWrapping.NoWrap;

                    // NaN is WPF's Auto size, so the single-line box takes its natural height
                    // rather than the 70 set for multi-line text.
                    txt_PropertyValue.Height = double.NaN;
                    txt_PropertyValue.Margin = new Thickness(1, 1, 1, 1);

                    bt_EditScript.Visibility = Visibility.Collapsed;
                }
            }
            else
                txt_PropertyValue.Height = Double.NaN;

            SetPropertyFields();
        }

        private void TextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            // Each edit rewrites all fields of Property, not just the one that changed.
            GetPropertyFields();
        }

        private void ComboBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            GetPropertyFields();
        }

        private void SetPropertyFields()
        {
            IgnoreChanges = true;

            if (Property == null)
            {
                cmb_PropertyValue.SelectedItem = null;
                txt_PropertyName.Text = "";
                txt_PropertyValue.Text = "";
                chk_PropertyValue.IsChecked = false;
                lbl_PropertySerializeAs.Text = "";
                chk_PropertyIsRequired.IsChecked = false;
                txt_Description.Text = "";
            }
            else
            {
                if (Property.SerializeAs == SerializeAsValues.Boolean)
                {
                    chk_PropertyValue.Visibility = Visibility.Visible;
                    txt_PropertyValue.Visibility = Visibility.Collapsed;
                    cmb_PropertyValue.Visibility = Visibility.Collapsed;

                    try
                    {
                        // The cast throws when Value is null or not a boxed bool, such as the
                        // string "true"; the box then shows unchecked.
                        chk_PropertyValue.IsChecked = (bool)Property.Value;
                    }
                    catch
                    {
                        chk_PropertyValue.IsChecked = false;
                    }
                }
                else
                {

                    if (String.IsNullOrEmpty(Property.StaticValues))
                    {
                        chk_PropertyValue.Visibility = Visibility.Collapsed;
                        txt_PropertyValue.Visibility = Visibility.Visible;
                        cmb_PropertyValue.Visibility = Visibility.Collapsed;

                        // Stored multi-line text holds line breaks as the two characters backslash
                        // and n; the next line turns them into carriage returns for display.
                        txt_PropertyValue.Text = Property.DisplayValue;
                        if (Property.Multiline) // restored newlines
                            txt_PropertyValue.Text = txt_PropertyValue.Text.Replace("\\n", "\r");
                    }
                    else
                    {
                        chk_PropertyValue.Visibility = Visibility.Collapsed;
                        txt_PropertyValue.Visibility = Visibility.Collapsed;
                        cmb_PropertyValue.Visibility = Visibility.Visible;

                        txt_PropertyValue.Text = "";
                        // StaticValues is a semicolon-separated list with "-" prepended as the
                        // empty choice. For example, "A;B" gives the items "-", "A" and "B", and a
                        // null or empty Value selects "-".
                        string[] vals = Property.StaticValues.Split(';');
                        List<string> items = new List<string>();
                        items.Add("-");
                        items.AddRange(vals);
                        cmb_PropertyValue.ItemsSource = items;
                        string selected = Property.Value == null ? "" : Property.Value.ToString();
                        if (String.IsNullOrEmpty(selected))
                            selected = "-";
                        cmb_PropertyValue.SelectedItem = selected;
                    }
                }

                txt_PropertyName.Text = Property.Name == null ? "" : Property.Name;
                txt_Description.Text = Property.Description == null ? "" : Property.Description;
                lbl_PropertySerializeAs.Text = SerializationHelper.GetDisplayString(Property.SerializeAs);
                chk_PropertyIsRequired.IsChecked = Property.IsRequired;
            }

            // Runs before IgnoreChanges is cleared, so enabling controls cannot trigger a
            // write-back either.
            EnablePropertyFields();
            IgnoreChanges = false;
        }


        private void GetPropertyFields()
        {
            if (IgnoreChanges)
                return;

            ConfigurationProperty prop = this.Property;
            if (prop == null)
                return;

            // The name is copied on every call, whichever control raised the event.
            prop.Name = txt_PropertyName.Text;

            if (prop.SerializeAs == SerializeAsValues.Boolean)
                prop.Value = chk_PropertyValue.IsChecked.Value;
            else
            {
                if (String.IsNullOrEmpty(prop.StaticValues))
                    prop.Value = txt_PropertyValue.Text;
                else
                {   // Combo
                    string selected = "";
                    if (cmb_PropertyValue.SelectedItem != null)
                        selected = cmb_PropertyValue.SelectedItem.ToString();
                    // Reverses the "-" placeholder added in SetPropertyFields, so choosing it
                    // stores an empty string.
                    if (selected == "-")
                        selected = "";

                    prop.Value = selected;
                }
            }

            // The label is not edited here, so SerializeAs round-trips through its display string
            // and keeps its value as long as SerializationHelper's two conversions match.
            prop.SerializeAs = SerializationHelper.GetSerializeAsValue(lbl_PropertySerializeAs.Text);
            prop.IsRequired = chk_PropertyIsRequired.IsChecked.Value;
        }

        private void Combo_Checked(object sender, RoutedEventArgs e)
        {
            GetPropertyFields();
        }

        void EnablePropertyFields()
        {
            ConfigurationProperty prop = this.Property;
            if (prop == null)
            {
                txt_PropertyValue.IsReadOnly = true;
                chk_PropertyValue.IsEnabled = false;
                cmb_PropertyValue.IsEnabled = false;

                return;
            }

            // Compound properties (multi-properties or ones with child Properties) get a read-only
            // text box so their value cannot be typed directly. Properties is dereferenced here,
            // so it has to be non-null.
            txt_PropertyValue.IsReadOnly = prop.IsMultiProperty || prop.Properties.Count > 0;
            chk_PropertyValue.IsEnabled = true;
            cmb_PropertyValue.IsEnabled = true;
        }

        // HANDLES THE SCRIPT EDIT BUTTON

        private void bt_EditScript_Click(object sender, RoutedEventArgs e)
        {
            // Opens a modal dialog with the current text in a monospaced font. OK copies the
            // edited content into the text box, which raises TextChanged and so updates Property;
            // Close discards the edit.
            DialogWindow dw = new DialogWindow();
            dw.FontFamily = this.FontFamily;

            TextEditForm textEdit = new TextEditForm();
            textEdit.Init(txt_PropertyValue.Text);
            textEdit.SetFontFamily("Courier New");

            textEdit.OKClicked += (s1, e1) =>
            {
                txt_PropertyValue.Text = textEdit.Content;
                dw.Close();
            };

            textEdit.CloseClicked += (s2, e2) =>
            {
                dw.Close();
            };

            // The dialog is 20 pixels smaller than the main window in each dimension and centred
            // on it. For example, a 1000 by 800 window gives 980 by 780 at (10, 10).
            double sW = Application.Current.MainWindow.ActualWidth - 20;
            double sH = Application.Current.MainWindow.ActualHeight - 20;
            Size window = new Size(sW, sH);
            Point startpos = new Point(Application.Current.MainWindow.ActualWidth / 2 - sW / 2, Application.Current.MainWindow.ActualHeight / 2 - sH / 2);
            dw.Init(textEdit, "Edit Value", startpos, window);
            dw.ShowDialog();
        }

        private void txt_PropertyValue_KeyDown(object sender, KeyEventArgs e)
        {
            // In multi-line properties, Tab inserts two tab characters at the caret, replacing any
            // selection, and marking the event handled keeps focus from moving to the next
            // control.
            if (Property != null && Property.Multiline && e.Key == System.Windows.Input.Key.Tab)
            {
                txt_PropertyValue.SelectedText = "\t\t";
                e.Handled = true;
            }
        }
    }
}
