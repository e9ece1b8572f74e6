// Stands in for Caliburn.Micro's PropertyChangedBase and INotifyPropertyChangedEx (change notification
// for view models and models: NotifyOfPropertyChange by name or by () => Property, Refresh, IsNotifying).
using System;
using System.ComponentModel;
using System.Linq.Expressions;
using System.Runtime.Serialization;

namespace Caliburn.Micro
{
    public interface INotifyPropertyChangedEx : INotifyPropertyChanged
    {
        bool IsNotifying { get; set; }
        void NotifyOfPropertyChange(string propertyName);
        void Refresh();
    }

    [DataContract]
    public class PropertyChangedBase : INotifyPropertyChangedEx
    {
        public PropertyChangedBase()
        {
            IsNotifying = true;
        }

        public virtual event PropertyChangedEventHandler PropertyChanged;

        /// <summary>False stops all change events until it is set back.</summary>
        public bool IsNotifying { get; set; }

        /// <summary>Raises a change of every property (empty name).</summary>
        public virtual void Refresh()
        {
            NotifyOfPropertyChange(string.Empty);
        }

        /// <summary>Raises PropertyChanged on the UI thread where there is one, else in place.</summary>
        public virtual void NotifyOfPropertyChange(string propertyName)
        {
            if (IsNotifying)
                Execute.OnUIThread(() => OnPropertyChanged(new PropertyChangedEventArgs(propertyName)));
        }

        public void NotifyOfPropertyChange<TProperty>(Expression<Func<TProperty>> property)
        {
            NotifyOfPropertyChange(property.GetMemberInfo().Name);
        }

        protected void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            var handler = PropertyChanged;
            if (handler != null)
                handler(this, e);
        }
    }

    internal static class ExpressionExtensions
    {
        /// <summary>The member that () => X or x => x.Y names (through a boxing conversion too).</summary>
        public static System.Reflection.MemberInfo GetMemberInfo(this Expression expression)
        {
            var lambda = (LambdaExpression)expression;
            var body = lambda.Body as UnaryExpression;
            var member = body != null ? (MemberExpression)body.Operand : (MemberExpression)lambda.Body;
            return member.Member;
        }
    }
}
