/*
 * A WPF editor panel for one FormSection's layout and appearance. Init copies the section's fields
 * into the controls with SuspendUpdates set, so the change events raised while filling them do not
 * write back. After that, each combo, checkbox or colour change, and any text typed into a focused
 * box, calls ApplyChanges. ApplyChanges copies every field back and moves the section to another
 * tab if a different one is picked. The column-widths button opens a modal designer whose result
 * goes back through the text box.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using BELRELIO.PowerForms.Lib;
using BELRELIO.PowerForms.Controls;

namespace BELRELIO.PowerForms
{
    public partial class SectionPropertiesEditor : UserControl
    { 
        /// <summary>
        /// True only while Init fills the controls. Every change handler returns early while it is
        /// set.
        /// </summary>
        bool SuspendUpdates = false;
        FormSection Section;
        FormTemplate FormTemplate;

        /// <summary>
        /// These are the only corner radius and border width values the combos offer: 0 through 10.
        /// </summary>
        int[] RadiusDataSource = new int[11] { 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10 };
        int[] BorderWidthDataSource = new int[11] { 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10 };


        public SectionPropertiesEditor()
        {
            InitializeComponent();
            this.cmb_CornerRadius.ItemsSource = RadiusDataSource;
            this.cmb_BorderWidth.ItemsSource = BorderWidthDataSource;

        }

        /// <summary>
        /// Only edits to the box that has keyboard focus get through. Text set from code is ignored
        /// unless focus was moved there first.
        /// </summary>
        private void Text_Changed(object sender, TextChangedEventArgs e)
        {
            if (SuspendUpdates)
                return;

            // Not interested in programmatic changes (ie check if focus is on us or not)
            if (!(sender is UIElement) || Keyboard.FocusedElement != sender)
                return;

            ApplyChanges();
        }

        private void Combo_Changed(object sender, SelectionChangedEventArgs e)
        {
            if (SuspendUpdates)
                return;

            ApplyChanges();
        }

        private void Checkbox_Checked(object sender, RoutedEventArgs e)
        {
            if (SuspendUpdates)
                return;

            ApplyChanges();

            if (sender == chk_Collapsing)
                CheckCollapsingControls();

        }

        /// <summary>
        /// When Collapsing is off, IsCollapsed is cleared and locked, because a section that cannot
        /// collapse cannot start collapsed.
        /// </summary>
        private void CheckCollapsingControls()
        {
            if (!this.chk_Collapsing.IsChecked.Value)
            {
                this.chk_IsCollapsed.IsChecked = false;
                this.chk_IsCollapsed.IsEnabled = false;
            }
            else this.chk_IsCollapsed.IsEnabled = true;
        }

        private void ColorPicker_SelectedColorChanged(object sender, EventArgs e)
        {
            if (SuspendUpdates)
                return;

            ApplyChanges();
        }

        /// <summary>
        /// The section and template are stored even when null, so a later ApplyChanges does nothing
        /// rather than writing to an old section.
        /// </summary>
        public void Init(FormSection section, FormTemplate template)
        {

            Section = section;
            this.FormTemplate = template;

            if (Section == null) return;

            SuspendUpdates = true;

            // A tab with a null header is listed with an empty name. Its ID is used later to look
            // the tab up again.
            var tabs = new List<ComboItem>();
            foreach (FormTab tb in FormTemplate.Tabs)
                tabs.Add(new ComboItem { Id = tb.ID, Name = (tb.Header == null ? "" : tb.Header) });
            this.cmb_Tab.ItemsSource = tabs;

            var innerTabs = new List<ComboItem>();
            innerTabs.Add(new ComboItem { Id = "", Name = "None" });
            innerTabs.Add(new ComboItem { Id = "NewTab", Name = "New Tab" });
            innerTabs.Add(new ComboItem { Id = "TabContent", Name = "New Tab or Tab Content" });

            this.cmb_InnerTab.ItemsSource = innerTabs;
            // Index 0 ("None") is selected before the section's InnerTab value is applied through
            // Utils.SetComboValue.
            this.cmb_InnerTab.SelectedIndex = 0;
            Utils.SetComboValue(this.cmb_InnerTab, section.InnerTab, false);

            // The column choices start just above the highest GridColumn in use. For example,
            // controls in columns 0 and 2 give choices 3 to 30, while no controls give 1 to 30.
            int currentColumns = 0;
            if (Section.Controls.Count > 0)
            {
                foreach (FormControl c in section.Controls)
                {
                    if (c.GridColumn > currentColumns)
                        currentColumns = c.GridColumn;
                }
            }

            var datasource = new List<int>();
            for (int i = currentColumns; i < 30; i++)
                datasource.Add(i + 1);

            this.cmb_Columns.ItemsSource = datasource.ToArray();

            this.txt_Header.Text = Section.Header == null ? "" : Section.Header;
            this.txt_Key.Text = Section.Key == null ? "" : Section.Key;
            this.txt_ColumnWidths.Text = Section.ColumnWidths == null ? "" : Section.ColumnWidths;

            // A stored value outside the offered range leaves nothing selected. ApplyChanges then
            // keeps the old Columns value because of its null check.
            this.cmb_Columns.SelectedItem = Section.Columns;
            this.cmb_CornerRadius.SelectedItem = Section.CornerRadius;
            this.chk_ShowBorder.IsChecked = Section.ShowBorder;
            this.chk_IsCollapsed.IsChecked = Section.IsCollapsed;
            this.chk_Collapsing.IsChecked = Section.Collapsing;
            this.cmb_BorderWidth.SelectedItem = Section.BorderWidth;
            // The tab combo is cleared first, so a section with no parent tab shows no tab.
            this.cmb_Tab.SelectedItem = null;

            if (section.ParentTab != null)
                Utils.SetComboValue(this.cmb_Tab, Section.ParentTab.ID, true);

            this.BorderColorPicker.SelectedColor = Utils.GetColor(Section.BorderColor, Colors.Transparent);
            this.BackColorPicker.SelectedColor = Utils.GetColor(Section.BackColor, Colors.Transparent);

            // This runs while updates are still suspended, so IsCollapsed's enabled state matches
            // the loaded Collapsing value without writing to the section.
            CheckCollapsingControls();
            SuspendUpdates = false;
        }

        /// <summary>
        /// Every field is rewritten from the controls on each change, not only the one that
        /// changed.
        /// </summary>
        private void ApplyChanges()
        {
            if (Section == null) return;

            Section.Header = this.txt_Header.Text;
            Section.Key = this.txt_Key.Text;
            Section.ColumnWidths = this.txt_ColumnWidths.Text;
            Section.BackColor = Utils.GetColorString(this.BackColorPicker.SelectedColor);
            Section.BorderColor = Utils.GetColorString(this.BorderColorPicker.SelectedColor);
            Section.ShowBorder = this.chk_ShowBorder.IsChecked.Value;
            Section.IsCollapsed = this.chk_IsCollapsed.IsChecked.Value;
            Section.Collapsing = this.chk_Collapsing.IsChecked.Value;
            // IsCollapsed is forced off here as well, so the section stays consistent even if its
            // checkbox was still ticked.
            if (Section.Collapsing == false)
                Section.IsCollapsed = false;

            if (this.cmb_Columns.SelectedItem != null)
                Section.Columns = (int)this.cmb_Columns.SelectedItem;

            Section.CornerRadius = (int)this.cmb_CornerRadius.SelectedItem;
            Section.BorderWidth = (int)this.cmb_BorderWidth.SelectedItem;
            Section.InnerTab = Utils.GetComboValue(this.cmb_InnerTab);

            var item = this.cmb_Tab.SelectedItem as ComboItem;
            if (item != null)
            {
                var newtab = FormTemplate.GetTabById(item.Id);

                if (newtab != null)
                {
                    var oldtab = Section.ParentTab;
                    // ChangeParent is called only for a real move to a tab with a different ID.
                    if (oldtab == null || oldtab.ID != newtab.ID)
                        Section.ChangeParent(newtab);
                }

            }

        }

        private void bt_DesignColumnWidths_Click(object sender, RoutedEventArgs e)
        {
            var dia = new DelimitedListDesigner();
            dia.FlowDirection = this.FlowDirection;
            dia.Init(this.txt_ColumnWidths.Text, "*");

            var win = new DialogWindow();
            win.FontFamily = this.FontFamily;
            var size = new Size(300, 330);
            // The dialog is centred on the main window. A 1000×800 window puts the 300×330 dialog
            // at (350, 235).
            var point = new Point(Application.Current.MainWindow.ActualWidth / 2 - size.Width / 2, Application.Current.MainWindow.ActualHeight / 2 - size.Height / 2);
            win.Init(dia, "Setup Column Widths", point, size);
            dia.OKClicked += (s2, e2) =>
            {
                win.Close();
                // Focus is moved to the box before its text is set, so Text_Changed passes its
                // focus check and the new widths reach the section.
                this.txt_ColumnWidths.Focus();
                this.txt_ColumnWidths.Text = dia.DelimitedString;
            };

            dia.CancelClicked += (s2, e2) =>
            {
                win.Close();
            };

            // ShowDialog blocks until one of the handlers above closes the window.
            win.ShowDialog();

        }


    }
}
