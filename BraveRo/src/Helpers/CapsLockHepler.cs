/*
 * Attached properties that drive a caps-lock warning. Setting the enable flag on an element
 * subscribes it to PreviewKeyUp. Each key release then writes the current Caps Lock state into a
 * second attached Visibility property on that same element, which XAML can bind to show or hide a
 * notice.
 */
using System;
using System.Windows;
using System.Windows.Input;

namespace BraveRo.Helpers
{
    public class CapsLockHepler : DependencyObject
    {
        public static readonly DependencyProperty CapsLockHelperEnabledProperty =
            DependencyProperty.RegisterAttached("CapsLockHelperEnabled", typeof(bool),
                typeof(CapsLockHepler), new UIPropertyMetadata(false, OnCapsLockHelperEnabled));

        public static bool GetCapsLockHelperEnabled(DependencyObject obj)
        {
            return (bool)obj.GetValue(CapsLockHelperEnabledProperty);
        }

        public static void SetCapsLockHelperEnabled(DependencyObject obj, bool value)
        {
            obj.SetValue(CapsLockHelperEnabledProperty, value);
        }

        /// <summary>
        /// Defaults to Collapsed, so the notice stays hidden until the first key release inside the
        /// element.
        /// </summary>
        public static readonly DependencyProperty CapsLockNotificationVisibilityProperty =
            DependencyProperty.RegisterAttached("CapsLockNotificationVisibility", typeof(Visibility),
                typeof(CapsLockHepler), new UIPropertyMetadata(Visibility.Collapsed));

        public static Visibility GetCapsLockNotificationVisibility(DependencyObject obj)
        {
            return (Visibility)obj.GetValue(CapsLockNotificationVisibilityProperty);
        }

        public static void SetCapsLockNotificationVisibility(DependencyObject obj, Visibility value)
        {
            obj.SetValue(CapsLockNotificationVisibilityProperty, value);
        }

        #region behavior event handlers

        private static void OnCapsLockHelperEnabled(DependencyObject sender,
            DependencyPropertyChangedEventArgs e)
        {
            UIElement element = sender as UIElement;
            if (element != null)
            {
                // Removing the handler before adding it keeps a single subscription per element
                // when the flag is set more than once.
                element.PreviewKeyUp -= CtrlKeyUpHandler;
                element.PreviewKeyUp += CtrlKeyUpHandler;
            }
        }

        private static void CtrlKeyUpHandler(object sender, KeyEventArgs e)
        {
            // The sender is the element the handler was attached to, not the control that raised
            // the key event, so the visibility is stored on the element carrying the flag.
            var s = sender as DependencyObject;
            // Console.CapsLock reads the keyboard toggle at release time. For example, pressing
            // Caps Lock to turn it on makes the notice Visible when that key comes up.
            Visibility value = Console.CapsLock ? Visibility.Visible : Visibility.Collapsed;
            SetCapsLockNotificationVisibility(s, value);
        }

        #endregion //behavior event handlers
    }
}
