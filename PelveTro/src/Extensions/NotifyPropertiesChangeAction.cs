/*
 * Trigger action that, when fired, calls NotifyOfPropertyChange on a Caliburn.Micro
 * INotifyPropertyChangedEx target for each name in its Properties list. Both the target and the
 * list are dependency properties, so they can be set or bound from XAML.
 */
using System.Collections.Generic;
using System.Windows;

using Caliburn.Micro;
using System.Windows.Interactivity;

namespace PelveTro.Extensions
{
    class NotifyPropertiesChangeAction : TriggerAction<DependencyObject>
    {
        public static readonly DependencyProperty NotifyAbleProperty = DependencyProperty.Register("NotifyAble", typeof(INotifyPropertyChangedEx), typeof(NotifyPropertiesChangeAction),
            new UIPropertyMetadata(null));

        public INotifyPropertyChangedEx NotifyAble
        {
            get { return (INotifyPropertyChangedEx)GetValue(NotifyAbleProperty); }
            set { SetValue(NotifyAbleProperty, value); }
        }


        /// <summary>
        /// The default list instance would be shared by every instance of this action, so each
        /// instance sets its own list in the constructor.
        /// </summary>
        public static readonly DependencyProperty PropertiesProperty = DependencyProperty.Register("Properties", typeof(List<string>), typeof(NotifyPropertiesChangeAction), new UIPropertyMetadata(new List<string>()));

        public NotifyPropertiesChangeAction()
        {
            SetValue(PropertiesProperty, new List<string>());
        }

        public List<string> Properties
        {
            get { return (List<string>)GetValue(PropertiesProperty); }
            set { SetValue(PropertiesProperty, value); }
        }


        /// <summary>
        /// Nothing happens when no target is set or the list is null or empty. Names are notified
        /// in list order, and empty strings are skipped, since in INotifyPropertyChanged an empty
        /// name signals that all properties changed.
        /// </summary>
        protected override void Invoke(object parameter)
        {
            if (NotifyAble != null && this.Properties != null && this.Properties.Count > 0)
            {
                foreach (var item in this.Properties)
                {
                    if (item != string.Empty)
                    {
                        NotifyAble.NotifyOfPropertyChange(item);
                    }
                }
            }
        }
    }
}
