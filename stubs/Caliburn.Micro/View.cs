// Stands in for Caliburn.Micro's View.Model attached property (xmlns "http://www.caliburnproject.org"):
// a ContentControl whose View.Model is set shows the view that the naming convention finds for that
// model (…ViewModels.XViewModel → …Views.XView), with the model as its DataContext and the view's
// named elements joined to it by ViewModelBinder.
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup;

[assembly: XmlnsDefinition("http://www.caliburnproject.org", "Caliburn.Micro")]

namespace Caliburn.Micro
{
    public static class View
    {
        public static readonly DependencyProperty ModelProperty =
            DependencyProperty.RegisterAttached("Model", typeof(object), typeof(View), new PropertyMetadata(null, OnModelChanged));

        public static object GetModel(DependencyObject d)
        {
            return d.GetValue(ModelProperty);
        }

        public static void SetModel(DependencyObject d, object value)
        {
            d.SetValue(ModelProperty, value);
        }

        private static void OnModelChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var host = d as ContentControl;
            if (host == null)
                return;
            if (e.NewValue == null)
            {
                host.Content = null;
                return;
            }
            var view = WindowManager.LocateView(e.NewValue);
            var element = view as FrameworkElement;
            if (element != null)
                element.DataContext = e.NewValue;
            ViewModelBinder.Bind(e.NewValue, view);
            var viewAware = e.NewValue as IViewAware;
            if (viewAware != null)
                viewAware.AttachView(view);
            host.Content = view;
        }
    }
}
