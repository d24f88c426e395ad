// Stand-in for the Silverlight Toolkit's TreeViewExtensions.SelectItem: selects the container of an item at any depth.
namespace System.Windows.Controls
{
    public static class TreeViewExtensions
    {
        public static void SelectItem(this TreeView view, object item)
        {
            TreeViewItem container = GetContainerFromItem(view, item);
            if (container != null)
            {
                container.IsSelected = true;
            }
        }

        static TreeViewItem GetContainerFromItem(ItemsControl parent, object item)
        {
            TreeViewItem container = parent.ItemContainerGenerator.ContainerFromItem(item) as TreeViewItem;
            if (container != null)
            {
                return container;
            }
            foreach (object child in parent.Items)
            {
                ItemsControl childContainer = parent.ItemContainerGenerator.ContainerFromItem(child) as ItemsControl;
                if (childContainer != null)
                {
                    container = GetContainerFromItem(childContainer, item);
                    if (container != null)
                    {
                        return container;
                    }
                }
            }
            return null;
        }
    }
}
