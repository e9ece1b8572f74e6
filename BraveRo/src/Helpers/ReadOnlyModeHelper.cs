/*
 * An inheritable attached flag that keeps elements disabled while read-only mode is on. A change
 * to true disables the element, and descendants also receive it through inheritance.
 * OnEnabledChanged then hooks IsEnabledChanged so that any later re-enable is pushed back to
 * false. Unloaded removes those hooks.
 */
using System.Windows;

namespace BraveRo.Helpers
{
    public static class ReadOnlyModeHelper
    {
        /// <summary>
        /// Identifies the <see cref="ReadOnlyModeProperty"/> dependency property.
        /// </summary>
        public static readonly DependencyProperty ReadOnlyModeProperty =
            DependencyProperty.RegisterAttached("ReadOnlyMode", typeof(bool),
            typeof(ReadOnlyModeHelper), new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.Inherits, OnEnabledChanged));

        public static bool GetReadOnlyMode(DependencyObject dp)
        {
            return (bool)dp.GetValue(ReadOnlyModeProperty);
        }

        public static void SetReadOnlyMode(DependencyObject dp, bool value)
        {
            dp.SetValue(ReadOnlyModeProperty, value);
            // An already disabled element is left as it is. Otherwise IsEnabled becomes the
            // inverse of the value, so true on an enabled button disables it.
            if (!((FrameworkElement)dp).IsEnabled)
                return;
            FrameworkElement fe = dp as FrameworkElement;
            if (fe != null)
            {
                fe.IsEnabled = !value;
            }

        }

        private static void OnEnabledChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            FrameworkElement fe = d as FrameworkElement;
            if (fe == null)
                return;
            // Only a change to true is acted on. A change to false returns here without touching
            // IsEnabled or the handlers.
            if ((bool)e.NewValue == false)
                return;
            fe.IsEnabled = !((bool)e.NewValue);
            if (!GetReadOnlyMode(d))
                return;
            // HandleUnloaded removes both subscriptions. They are added again only when the flag
            // next changes to true.
            fe.Unloaded += HandleUnloaded;
            fe.IsEnabledChanged += HandleEnabledChanged;
        }

        public static void HandleEnabledChanged(object o, DependencyPropertyChangedEventArgs e)
        {
            // If read-only mode is on and something sets IsEnabled back to true, it is immediately
            // reset to false.
            if (GetReadOnlyMode(o as DependencyObject) && (bool)e.NewValue)
            {
                ((FrameworkElement)o).IsEnabled = false;
            }
        }

        public static void HandleUnloaded(object sender, RoutedEventArgs e)
        {
            ((FrameworkElement)sender).Unloaded -= HandleUnloaded;
            ((FrameworkElement)sender).IsEnabledChanged -= HandleEnabledChanged;
        }
    }
}
