// Stands in for Telerik's tree helper FindChildByType<T>: the first element of type T below an
// element, searched through the visual tree and, for items controls, through their items.
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace Telerik.Windows.Controls
{
    public static class ChildrenOfTypeExtensions
    {
        public static T FindChildByType<T>(this DependencyObject element) where T : class
        {
            if (element == null)
                return null;

            var count = element is Visual ? VisualTreeHelper.GetChildrenCount(element) : 0;
            for (var i = 0; i < count; i++)
            {
                var child = VisualTreeHelper.GetChild(element, i);
                var found = child as T ?? child.FindChildByType<T>();
                if (found != null)
                    return found;
            }

            var itemsControl = element as ItemsControl;
            if (itemsControl != null)
            {
                foreach (var item in itemsControl.Items)
                {
                    var found = item as T ?? (item as DependencyObject).FindChildByType<T>();
                    if (found != null)
                        return found;
                }
            }
            return null;
        }
    }
}
