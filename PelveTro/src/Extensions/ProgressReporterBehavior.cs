/*
 * Connects a BusyWait control's progress bar to a progress reporter while the control is loaded.
 * On Loaded it registers ProgressReporter under Key with the singleton IProgressReporterService,
 * passing a callback that optionally converts each value and writes it to ProgressBarValue. On
 * Unloaded or detach it deregisters Key. The Loaded and Unloaded handlers hand over to each other,
 * so a control that is unloaded and loaded again registers again, and _isClean keeps one
 * registration from being deregistered twice.
 */
using System;
using System.Windows;
using System.Windows.Data;
using System.Windows.Interactivity;
using System.Windows.Threading;
using Caliburn.Micro;
using WmuxDALIntefaces;
using BraveRo.Controls;

namespace PelveTro.Extensions
{
    public class ProgressReporterBehavior : Behavior<BusyWait>
    {
        public static readonly DependencyProperty ProgressReporterProperty = DependencyProperty.Register("ProgressReporter", typeof(IProgressReporter), typeof(ProgressReporterBehavior), new UIPropertyMetadata(null));

        public static readonly DependencyProperty ConverterProperty = DependencyProperty.Register("Converter", typeof(IValueConverter), typeof(ProgressReporterBehavior), new UIPropertyMetadata(null));

        public static readonly DependencyProperty ConverterParameterProperty = DependencyProperty.Register("ConverterParameter", typeof(object), typeof(ProgressReporterBehavior), new UIPropertyMetadata(null));

        /// <summary>
        /// _isClean is cleared after each registration, and CLeanUp sets it so that Unloaded
        /// followed by OnDetaching deregisters only once.
        /// </summary>
        private bool _isClean;

        /// <summary>
        /// Key is the registration name in the progress service. With no Key, or no
        /// ProgressReporter, Loaded registers nothing.
        /// </summary>
        public string Key { get; set; }

        public IProgressReporter ProgressReporter
        {
            get { return (IProgressReporter)GetValue(ProgressReporterProperty); }
            set { SetValue(ProgressReporterProperty, value); }
        }

        public IValueConverter Converter
        {
            get { return (IValueConverter)GetValue(ConverterProperty); }
            set { SetValue(ConverterProperty, value); }
        }

        public object ConverterParameter
        {
            get { return GetValue(ConverterParameterProperty); }
            set { SetValue(ConverterParameterProperty, value); }
        }

        protected override void OnAttached()
        {
            AssociatedObject.Loaded += AssociatedObjectLoaded;
            base.OnAttached();
        }

        void AssociatedObjectLoaded(object sender, RoutedEventArgs e)
        {
            // Unsubscribes first so a later Loaded never registers the same Key a second time
            // while it is still registered; Unloaded subscribes again.
            AssociatedObject.Loaded -= AssociatedObjectLoaded;
            // Returning here also leaves Unloaded unsubscribed, so nothing subscribes Loaded again
            // for this control.
            if (ProgressReporter == null || string.IsNullOrEmpty(Key))
            {
                return;
            }
            // The update is wrapped in Dispatch.OnUiThread before the control is touched. A
            // Converter, when set, is asked for a double, with ConverterParameter and a null
            // culture.
            IoC.Get<IServiceLocator>().ServiceFactory<WmuxDALIntefaces.ISingletoneServiceFactory>().Service<IProgressReporterService>().Register(Key, ProgressReporter, (value) => Dispatch.OnUiThread(() =>
             {
                 if (Converter != null)
                 {
                     value = (double)Converter.Convert(value, typeof(double), ConverterParameter, null);
                 }
                 AssociatedObject.ProgressBarValue = (int)value;
             })
            );
            _isClean = false;
            AssociatedObject.Unloaded += AssociatedObjectUnloaded;
        }

        void AssociatedObjectUnloaded(object sender, RoutedEventArgs e)
        {
            AssociatedObject.Unloaded -= AssociatedObjectUnloaded;
            // Subscribing to Loaded again lets a later reload register the reporter again under
            // the same Key.
            AssociatedObject.Loaded += AssociatedObjectLoaded;
            CLeanUp();
        }

        protected override void OnDetaching()
        {
            // Both handlers are removed because either one may be subscribed, depending on whether
            // the control is currently loaded.
            AssociatedObject.Loaded -= AssociatedObjectLoaded;
            AssociatedObject.Unloaded -= AssociatedObjectUnloaded;
            CLeanUp();
            base.OnDetaching();
        }

        private void CLeanUp()
        {
            if (_isClean)
            {
                return;
            }
            _isClean = true;
            IoC.Get<IServiceLocator>().ServiceFactory<WmuxDALIntefaces.ISingletoneServiceFactory>().Service<IProgressReporterService>().Deregister(Key);
        }
    }
}
