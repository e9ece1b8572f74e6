// Stands in for Caliburn.Micro's name conventions, applied when WindowManager or View.Model binds a
// view to its model. Each element named (x:Name) in the view's own XAML is joined to the model's
// public member of that name:
// - a parameterless method: a button's Click calls it; a bool property Can<Name> of the model, if
//   there is one, is bound to the button's IsEnabled;
// - a property: the element's default property is bound to it, unless that one is bound already:
//   TextBox.Text (two-way, updated as typed), ToggleButton.IsChecked, Selector.ItemsSource with
//   SelectedItem bound to Selected<Name> or Active<Name>, ItemsControl.ItemsSource, ContentControl
//   View.Model (Content for a string or value), TextBlock.Text, RangeBase.Value.
// A read-only property is bound one way. Names in templates and in nested views are not looked at.
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;

namespace Caliburn.Micro
{
    public static class ViewModelBinder
    {
        public static void Bind(object model, DependencyObject view)
        {
            var root = view as FrameworkElement;
            if (model == null || root == null)
                return;
            var modelType = model.GetType();
            // Only the names of the view's own XAML: FindName on the root searches its name scope.
            foreach (var element in NamedElements(root).Where(e => root.FindName(e.Name) == e).ToList())
            {
                var method = modelType.GetMethods().FirstOrDefault(m => m.Name == element.Name && !m.IsSpecialName && m.GetParameters().Length == 0);
                var property = modelType.GetProperties().FirstOrDefault(p => p.Name == element.Name);
                if (method != null && element is ButtonBase)
                    BindMethod(model, method, (ButtonBase)element);
                else if (property != null)
                    BindProperty(model, property, element);
            }
        }

        private static IEnumerable<FrameworkElement> NamedElements(DependencyObject parent)
        {
            foreach (var child in LogicalTreeHelper.GetChildren(parent).OfType<FrameworkElement>())
            {
                if (!string.IsNullOrEmpty(child.Name))
                    yield return child;
                foreach (var named in NamedElements(child))
                    yield return named;
            }
        }

        private static void BindMethod(object model, MethodInfo method, ButtonBase button)
        {
            button.Click += (s, e) =>
            {
                try
                {
                    method.Invoke(model, null);
                }
                catch (TargetInvocationException ex)
                {
                    ExceptionDispatchInfo.Capture(ex.InnerException).Throw();
                }
            };
            var guard = model.GetType().GetProperties().FirstOrDefault(p => p.Name == "Can" + method.Name);
            if (guard != null && guard.PropertyType == typeof(bool))
                SetBinding(model, guard, button, UIElement.IsEnabledProperty);
        }

        private static void BindProperty(object model, PropertyInfo property, FrameworkElement element)
        {
            if (element is TextBox)
                SetBinding(model, property, element, TextBox.TextProperty);
            else if (element is ToggleButton)
                SetBinding(model, property, element, ToggleButton.IsCheckedProperty);
            else if (element is ItemsControl)
            {
                SetBinding(model, property, element, ItemsControl.ItemsSourceProperty);
                var selected = model.GetType().GetProperties().FirstOrDefault(p => p.Name == "Selected" + property.Name || p.Name == "Active" + property.Name);
                if (selected != null && element is Selector)
                    SetBinding(model, selected, element, Selector.SelectedItemProperty);
            }
            else if (element is ContentControl)
            {
                var isValue = property.PropertyType == typeof(string) || property.PropertyType.IsValueType;
                SetBinding(model, property, element, isValue ? ContentControl.ContentProperty : View.ModelProperty);
            }
            else if (element is TextBlock)
                SetBinding(model, property, element, TextBlock.TextProperty);
            else if (element is RangeBase)
                SetBinding(model, property, element, RangeBase.ValueProperty);
        }

        private static void SetBinding(object model, PropertyInfo property, FrameworkElement element, DependencyProperty target)
        {
            if (BindingOperations.IsDataBound(element, target))
                return;
            var binding = new Binding(property.Name) { Source = model };
            if (property.GetSetMethod() == null)
                binding.Mode = BindingMode.OneWay;
            if (element is TextBox)
                binding.UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged;
            element.SetBinding(target, binding);
        }
    }
}
