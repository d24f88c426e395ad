/*
 * Edits a ConfigurationBag as a tree. Init loads either the passed bag or copies of its items into
 * PropTree. Selecting a tree item hands its property to PropEditor and enables New, Delete, Up and
 * Down depending on whether the item or its parent is a multi-property. Those buttons change the
 * tree items and the underlying property lists together. OK and Cancel only raise events, and the
 * edited bag is exposed through Properties. When SourceControl is set, Add Fields appends a row
 * for each list-query attribute not yet named under the selected property.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Media.Animation;
using BELRELIO.PowerForms.Core.ControlConfiguration;
using BELRELIO.PowerForms.Core;

namespace BELRELIO.PowerForms.RunTimeDesign
{
    public partial class ExtraConfigurationTree : UserControl
    {
        public event EventHandler OKClicked;
        public event EventHandler CancelClicked;
        public ConfigurationBag Properties { get; private set; }
        public FormControl SourceControl { get; set; }
        public ExtraConfigurationTree()
        {
            InitializeComponent();
        }
        /// <summary>
        /// Clears the tree and editor first so nothing from an earlier bag stays visible. With
        /// Clone true, Properties becomes a new bag filled with each item's Clone(). With Clone
        /// false it is props itself, so edits land directly in the caller's bag.
        /// </summary>
        public void Init(ConfigurationBag props, bool Clone)
        {
            PropTree.Items.Clear();
            PropEditor.Init(null);
            PropTree.SelectItem(null);

            if (Clone)
            {
                Properties = new ConfigurationBag();
                // With Clone true and props null, Properties is left as an empty bag, but the tree
                // is never loaded.
                if (props == null) return;
                foreach (var itm in props)
                {
                    Properties.Add(itm.Clone());
                }
            }
            else
            {
                Properties = props;
            }
            // Properties can only be null here when Clone is false and props is null, and the tree
            // then stays empty.
            if (Properties == null) return;
            PropTree.Init(Properties);
            // Called directly with null arguments to set the editor and button states for whatever
            // is selected after loading; the handler never reads its arguments.
            PropTree_SelectedItemChanged(null, null);
        }

        private void bt_New_Click(object sender, RoutedEventArgs e) {

            var item = PropTree.SelectedItem as TreeViewItem;
            if (item == null) return;
            var cfItem = item.Tag as ConfigurationProperty;
            if (cfItem != null)
            {
                // Each property returned by AddChild gets its own tree item under the selected
                // one, so the tree mirrors the new children.
                var cld = cfItem.AddChild();
                foreach (var iTem in cld)
                {
                    PropTree.AddProperty(iTem, item, true);
                }
            }
            this.UpdateLayout();
        }

        private void bt_Delete_Click(object sender, RoutedEventArgs e) {
            var item = PropTree.SelectedItem as TreeViewItem;
            if (item == null) return;

            var cfItem = item.Tag as ConfigurationProperty;
            if (cfItem == null) return;

            var parent = item.Parent as TreeViewItem;
            // A tree item with no TreeViewItem parent is top level, so its property is removed
            // from the root bag. Otherwise it is removed from its parent property's list, which
            // keeps the model and the tree in step.
            if (parent == null)
            {
                this.Properties.Remove(cfItem);
                PropTree.Items.Remove(item);
            }
            else {
                if (parent != null && parent.Tag != null && parent.Tag is ConfigurationProperty)
                {
                    (parent.Tag as ConfigurationProperty).Properties.Remove(cfItem);
                    parent.Items.Remove(item);
                }                
            }
        }

        /// <summary>
        /// Everything is disabled first, so with no selection, or a tag that is not a
        /// ConfigurationProperty, all four buttons stay off and the editor is empty.
        /// </summary>
        private void PropTree_SelectedItemChanged(object sender, RoutedPropertyChangedEventArgs<object> e) {
            PropEditor.Init(null);
            bt_New.IsEnabled = false;
            bt_Delete.IsEnabled = false;
            bt_Up.IsEnabled = false;
            bt_Down.IsEnabled = false;
            var item = PropTree.SelectedItem as TreeViewItem;
            if (item == null) return;

            ConfigurationProperty selProp = item.Tag as ConfigurationProperty;
            ConfigurationProperty parentProp = null;
            if (item.Parent != null && item.Parent is TreeViewItem) {
                parentProp = (item.Parent as TreeViewItem).Tag as ConfigurationProperty;
            }
            var prp = item.Tag as ConfigurationProperty;
            bt_New.IsEnabled = prp != null && prp.IsMultiProperty;
            // Delete, Up and Down share one rule: only children of a multi-property can be removed
            // or reordered. A top-level item, whose parentProp stays null, therefore never enables
            // these buttons.
            bt_Delete.IsEnabled = prp != null && parentProp != null && parentProp.IsMultiProperty;
            bt_Up.IsEnabled = bt_Delete.IsEnabled;
            bt_Down.IsEnabled = bt_Delete.IsEnabled;
            if (selProp != null) {
                PropEditor.Init(selProp);
            }

            // The Add Fields button shows only when the selected property's name is exactly
            // Fields.
            bt_AddFields.Visibility = prp != null && prp.Name == "Fields" ? Visibility.Visible : System.Windows.Visibility.Collapsed;
        }

        private void bt_OK_Click(object sender, RoutedEventArgs e)
        {
            if (this.OKClicked != null) {
                this.OKClicked(this, null);
            }
        }

        private void bt_Cancel_Click(object sender, RoutedEventArgs e)
        {
            if (this.CancelClicked != null)
            {
                this.CancelClicked(this, null);
            }
        }

        private void bt_Up_Click(object sender, RoutedEventArgs e)
        {
            var item = PropTree.SelectedItem as TreeViewItem;
            if (item == null) return;

            var cfItem = item.Tag as ConfigurationProperty;
            if (cfItem == null) return;

            var parent = item.Parent as TreeViewItem;
            if (parent == null) return;
            // Moving assumes the item's index among its parent's tree children equals its index in
            // the parent property's Properties list. For example, an item at index 2 is removed
            // from both and reinserted at 1 in both, while index 0 is already first and nothing
            // happens.
            var indx = parent.Items.IndexOf(item);
            if (indx > 0)
            {
                parent.Items.Remove(item);
                parent.Items.Insert(indx - 1, item);
                var pcp = parent.Tag as ConfigurationProperty;
                pcp.Properties.Remove(cfItem);
                pcp.Properties.Insert(indx - 1, cfItem);
                // Reselects the moved item so the buttons and editor keep pointing at it after the
                // remove and insert.
                item.IsSelected = true;
                PropTree.UpdateLayout();
            }
        }

        private void bt_Down_Click(object sender, RoutedEventArgs e)
        {
            var item = PropTree.SelectedItem as TreeViewItem;
            if (item == null) return;

            var cfItem = item.Tag as ConfigurationProperty;
            if (cfItem == null) return;

            var parent = item.Parent as TreeViewItem;
            if (parent == null) return;
            var indx = parent.Items.IndexOf(item);
            // Mirrors bt_Up_Click. With 3 children, index 2 is last and is left alone, while index
            // 1 moves to 2 in both the tree and the property list.
            if (indx < parent.Items.Count - 1)
            {
                parent.Items.Remove(item);
                parent.Items.Insert(indx + 1, item);
                var pcp = parent.Tag as ConfigurationProperty;
                pcp.Properties.Remove(cfItem);
                pcp.Properties.Insert(indx + 1, cfItem);
                item.IsSelected = true;
                PropTree.UpdateLayout();
            }
        }

        private void bt_AddFields_Click(object sender, RoutedEventArgs e)
        {
            if (this.SourceControl == null) return;
            var item = PropTree.SelectedItem as TreeViewItem;
            if (item == null) return;

            var cfItem = item.Tag as ConfigurationProperty;
            // Needs a list query name on the source control and a query of that name in its parent
            // template; FirstOrDefault takes the first one if names repeat.
            if (string.IsNullOrEmpty(this.SourceControl.Detail_ListQueryName)) return;
            var lq = this.SourceControl.ParentTemplate.ListQueries.FirstOrDefault(a => a.Name == this.SourceControl.Detail_ListQueryName);
            if (lq == null) return;
            foreach (var attribute in lq.Attributes)
            {
                var foundAttribute = false;
                // An attribute counts as present when any existing row has a Name sub-property
                // whose value, as a string, equals it. Running this a second time therefore adds
                // no duplicate rows.
                foreach (var prop in cfItem.Properties)
                {
                    var propSubItems = prop.Properties;
                    var foundProp = propSubItems.FirstOrDefault(a => a.Name == "Name" && a.Value.ToString() == attribute);
                    if (foundProp != null)
                    {
                        foundAttribute = true;
                    }
                }
                if (!foundAttribute)
                {
                    //Add
                    var newRows = cfItem.AddChild();
                    // Only the first property returned by AddChild gets its Name and Header set to
                    // the attribute. All the returned properties are then added to the tree under
                    // the selected item.
                    foreach (var itm in newRows[0].Properties)
                    {
                        if (itm.Name == "Name") {
                            itm.Value = attribute;
                        }
                        if (itm.Name == "Header") {
                            itm.Value = attribute;
                        }
                    }
                    foreach (var itm in newRows)
                    {                        
                        PropTree.AddProperty(itm, item, true);
                    }
                }
            }
        }
    }
}
