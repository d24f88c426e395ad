/*
 * Shows a ConfigurationBag as a tree in which each ConfigurationProperty becomes a TreeViewItem
 * tagged with that property and nested by its sub-properties. Init rebuilds the tree, AddProperty
 * builds items recursively and subscribes to each property's changes, and FindItem locates a
 * property's item so that GetItemHeader can rebuild its label when Name or Value changes.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Media.Animation;
using BELRELIO.PowerForms.Core.ControlConfiguration;
using System.ComponentModel;
using BELRELIO.PowerForms.Controls;
using System.Windows.Media.Imaging;

namespace BELRELIO.PowerForms.RunTimeDesign
{
    public class PropertyTreeView : TreeView
    {
        public ConfigurationBag Properties { get; private set; }
        public PropertyTreeView()
        {
            this.SelectedItemChanged += new RoutedPropertyChangedEventHandler<object>(PropertyTreeView_SelectedItemChanged);
        }

        /// <summary>
        /// Existing items are cleared first, and a null bag leaves the tree empty. After all
        /// top-level properties are added and a layout pass runs, the first top-level item is
        /// passed to SelectItem.
        /// </summary>
        public void Init(ConfigurationBag props)
        {
            this.Items.Clear();
            this.Properties = props;
            if (Properties == null)
                return;
            foreach (ConfigurationProperty p in this.Properties)
                this.AddProperty(p, null ,false);

            this.UpdateLayout();

            if (this.Items.Count > 0)
                this.SelectItem(this.Items[0] as TreeViewItem);
            
        }

        void PropertyTreeView_SelectedItemChanged(object sender, RoutedPropertyChangedEventArgs<object> e)
        {

        }


        internal TreeViewItem AddProperty(ConfigurationProperty p, TreeViewItem parent, bool expand)
        {
            // On a Name or Value change the handler searches the whole tree for the item and
            // replaces its header; changes to other property names are ignored.
            p.PropertyChanged += (s, e) =>
            {
                if (e.PropertyName == "Name" || e.PropertyName == "Value")
                {
                    var i = FindItem(s as ConfigurationProperty, null);
                    if (i != null)
                        i.Header = GetItemHeader(s as ConfigurationProperty);
                }
            };
            
            var tv = new TreeViewItem() { Header = GetItemHeader(p), Tag = p };
            
            if (parent == null)
                this.Items.Add(tv);
            else
            {
                parent.Items.Add(tv);
                // The parent's expansion is set from expand each time a child is added; children
                // are built depth-first and the new item is returned.
                parent.IsExpanded = expand;
            }
            foreach (ConfigurationProperty sp in p.Properties)
            {
                AddProperty(sp, tv, expand) ;
            }
            return tv;
        }


        internal TreeViewItem FindItem(ConfigurationProperty p, TreeViewItem root)
        {
            // A null root searches each top-level item in turn. Tag is compared by reference, the
            // search is depth-first, the first match wins, and null means no item holds the
            // property.
            if (root == null)
            {
                foreach (TreeViewItem i in this.Items)
                {
                    var ri = FindItem(p, i);
                    if (ri != null)
                        return ri;
                }
                return null;
            }
            if (root.Tag == p)
                return root;
            foreach (TreeViewItem i in root.Items)
            {
                var ri = FindItem(p, i);
                if (ri != null)
                    return ri;
            }
            return null;
        }


        internal object GetItemHeader(ConfigurationProperty p)
        {
            StackPanel sp = new StackPanel() { Orientation = Orientation.Horizontal };
            var img = new Image() { Width = 10, Height = 10 };
            // Multi properties and properties with sub-properties get the folder icon; all others
            // get the green bullet.
            if (p.IsMultiProperty || p.Properties.Count() > 0)
                img.Source = new BitmapImage(new Uri("/BELRELIO.PowerWebForms.Designer;component/Images/folder.png", UriKind.Relative)); 
            else 
                img.Source = new BitmapImage(new Uri("/BELRELIO.PowerWebForms.Designer;component/Images/bullet_ball_green.png", UriKind.Relative));
            sp.Children.Add(img);
            string h = p.Name;
            // For a Field with children, the value of its child named Name is added in
            // parentheses, then a non-empty DisplayValue in brackets: Field with child Name City
            // and DisplayValue text gives Field (City) [text].
            if (p.Name == "Field" && p.Properties.Count() > 0)
            {
                var n = p.Properties.FirstOrDefault(a => a.Name == "Name");
                if (n != null && n.Value != null)
                    h += " (" + n.Value.ToString() + ")";
            }
            if (!string.IsNullOrEmpty(p.DisplayValue))
                h += " [" + p.DisplayValue + "]";
            var tb = new TextBlock() { Text = h, Margin = new Thickness(3, 0, 0, 0) };
            sp.Children.Add(tb);
            return sp;
        }

    }


}
