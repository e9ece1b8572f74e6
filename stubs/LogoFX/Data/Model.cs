// Stands in for LogoFX.Data.Model and NotifyPropertyChangedBase<T> (LogoFX library, not served).
// NotifyPropertyChangedBase<T> sits in namespace Caliburn.Micro: its users import no LogoFX namespace in common, only Caliburn.Micro.
using System;
using System.ComponentModel;
using System.Linq.Expressions;
using System.Reflection;

namespace Caliburn.Micro
{
    using LogoFX.Data;

    /// <summary>
    /// Base of objects that raise PropertyChanged. The handlers run on the calling thread.
    /// </summary>
    // Serializable, so that the parts' [DataContract] models (backups, settings files) may derive from it,
    // while Json.NET still saves all public properties of the models that are not data contracts (015's settings).
    [Serializable]
    public class NotifyPropertyChangedBase<T> : INotifyPropertyChanged where T : NotifyPropertyChangedBase<T>
    {
        [field: NonSerialized]
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>Raises PropertyChanged for the property that the expression names (() => Name).</summary>
        protected void OnPropertyChanged<TProperty>(Expression<Func<TProperty>> property)
        {
            OnPropertyChanged(PropertyNames.Of(property));
        }

        /// <summary>Raises PropertyChanged for the named property; null or "" means all properties.</summary>
        protected virtual void OnPropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        /// <summary>Same as OnPropertyChanged(string), under the name that callers also use.</summary>
        public virtual void NotifyOfPropertyChange(string propertyName)
        {
            OnPropertyChanged(propertyName);
        }

        public void NotifyOfPropertyChange<TProperty>(Expression<Func<TProperty>> property)
        {
            NotifyOfPropertyChange(PropertyNames.Of(property));
        }

        /// <summary>Tells listeners that every property may have changed.</summary>
        public void NotifyOfPropertiesChange()
        {
            OnPropertyChanged(string.Empty);
        }
    }

}

namespace LogoFX.Data
{
    using global::Caliburn.Micro;

    /// <summary>Base of the data objects (LogoFX.Data.Model): an int Id, a Name and a Description,
    /// which the parts' models read and set without declaring them (009's devices, features, diagnostics).</summary>
    [Serializable]
    public class Model : NotifyPropertyChangedBase<Model>, IModel<int>
    {
        private int _id;
        private string _name;
        private string _description;

        public virtual int Id
        {
            get { return _id; }
            set { _id = value; OnPropertyChanged("Id"); }
        }

        public virtual string Name
        {
            get { return _name; }
            set { _name = value; OnPropertyChanged("Name"); }
        }

        public virtual string Description
        {
            get { return _description; }
            set { _description = value; OnPropertyChanged("Description"); }
        }
    }

    internal static class PropertyNames
    {
        /// <summary>Name of the member that () => X or () => obj.X reads.</summary>
        public static string Of(LambdaExpression property)
        {
            Expression body = property.Body;
            if (body is UnaryExpression unary && (unary.NodeType == ExpressionType.Convert || unary.NodeType == ExpressionType.ConvertChecked))
                body = unary.Operand;
            if (body is MemberExpression member)
                return member.Member.Name;
            throw new ArgumentException("The expression must name a property: " + property, nameof(property));
        }
    }
}
