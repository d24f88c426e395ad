// Stand-in for Silverlight's UIElementCollection, which is an IEnumerable<UIElement> and so takes LINQ as it is.
using System.Linq;

namespace System.Windows.Controls
{
    public static class UIElementCollectionExtensions
    {
        public static UIElement FirstOrDefault(this UIElementCollection collection, Func<UIElement, bool> predicate)
        {
            return collection.Cast<UIElement>().FirstOrDefault(predicate);
        }
    }
}
