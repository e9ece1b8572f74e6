// Stands in for Caliburn.Micro's IWindowManager and WindowManager: shows a view model in a window
// (modal or not). The view is found by name (…ViewModels.XViewModel → …Views.XView) in the model's
// assembly and in AssemblySource; the window's DataContext is the model (the view's named elements
// joined to it by ViewModelBinder), the model is activated, asked CanClose when the window closes (the
// close waits for its answer) and deactivated (closed) after it.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;

namespace Caliburn.Micro
{
    public interface IWindowManager
    {
        bool? ShowDialog(object rootModel, object context = null, IDictionary<string, object> settings = null);
        void ShowWindow(object rootModel, object context = null, IDictionary<string, object> settings = null);
    }

    public class WindowManager : IWindowManager
    {
        public virtual bool? ShowDialog(object rootModel, object context = null, IDictionary<string, object> settings = null)
        {
            return CreateWindow(rootModel, true, context, settings).ShowDialog();
        }

        public virtual void ShowWindow(object rootModel, object context = null, IDictionary<string, object> settings = null)
        {
            CreateWindow(rootModel, false, context, settings).Show();
        }

        protected virtual Window CreateWindow(object rootModel, bool isDialog, object context, IDictionary<string, object> settings)
        {
            var view = LocateView(rootModel, context);
            var window = view as Window;
            if (window == null)
            {
                window = new Window
                {
                    Content = view,
                    SizeToContent = SizeToContent.WidthAndHeight,
                    WindowStartupLocation = WindowStartupLocation.CenterOwner
                };
            }

            window.DataContext = rootModel;
            ViewModelBinder.Bind(rootModel, view);
            if (rootModel is IHaveDisplayName && BindingOperations.GetBinding(window, Window.TitleProperty) == null)
                window.SetBinding(Window.TitleProperty, new Binding("DisplayName") { Mode = BindingMode.TwoWay });

            var owner = InferOwnerOf(window);
            if (owner != null)
                window.Owner = owner;
            else if (isDialog)
                window.WindowStartupLocation = WindowStartupLocation.CenterScreen;

            ApplySettings(window, settings);

            var viewAware = rootModel as IViewAware;
            if (viewAware != null)
                viewAware.AttachView(window, context);

            var activate = rootModel as IActivate;
            if (activate != null)
                activate.Activate();

            var closeConfirmed = false;
            window.Closing += (s, e) =>
            {
                var guard = rootModel as IGuardClose;
                if (guard == null || e.Cancel || closeConfirmed)
                    return;
                // An answer that comes back at once decides this close; until an answer comes the
                // close is cancelled, and a later yes closes the window then.
                var pending = true;
                bool? answer = null;
                guard.CanClose(result =>
                {
                    if (pending)
                        answer = result;
                    else if (result)
                    {
                        closeConfirmed = true;
                        window.Close();
                    }
                });
                pending = false;
                e.Cancel = answer != true;
            };
            window.Closed += (s, e) =>
            {
                var deactivate = rootModel as IDeactivate;
                if (deactivate != null)
                    deactivate.Deactivate(true);
            };
            return window;
        }

        protected virtual Window InferOwnerOf(Window window)
        {
            var application = Application.Current;
            if (application == null)
                return null;
            var active = application.Windows.OfType<Window>().FirstOrDefault(w => w.IsActive) ?? application.MainWindow;
            return active == window ? null : active;
        }

        private static void ApplySettings(object target, IDictionary<string, object> settings)
        {
            if (settings == null)
                return;
            foreach (var pair in settings)
            {
                var property = target.GetType().GetProperty(pair.Key);
                if (property != null)
                    property.SetValue(target, pair.Value, null);
            }
        }

        /// <summary>Finds and creates the view of a model by the naming convention, or the view its UseView attribute names.</summary>
        public static UIElement LocateView(object model, object context = null)
        {
            var modelType = model.GetType();
            var viewName = modelType.FullName.Replace(".ViewModels.", ".Views.");
            var tick = viewName.IndexOf('`');
            if (tick >= 0)
                viewName = viewName.Substring(0, tick);
            if (viewName.EndsWith("ViewModel"))
                viewName = viewName.Substring(0, viewName.Length - "Model".Length);
            var useView = (UseViewAttribute)Attribute.GetCustomAttribute(modelType, typeof(UseViewAttribute));
            if (useView != null)
                viewName = viewName.Substring(0, viewName.LastIndexOf('.') + 1) + useView.ViewName;
            if (context != null)
                viewName = viewName.Substring(0, viewName.Length - "View".Length) + "." + context;

            var assemblies = new[] { modelType.Assembly }.Concat(AssemblySource.Instance).Distinct();
            var viewType = assemblies.Select(a => a.GetType(viewName, false)).FirstOrDefault(t => t != null);
            if (viewType == null)
                return new TextBlock { Text = "Cannot find view for " + modelType + "." };
            return (UIElement)Activator.CreateInstance(viewType);
        }
    }
}
