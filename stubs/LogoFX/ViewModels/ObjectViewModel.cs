// Stands in for LogoFX.ViewModels: IObjectViewModel(<T>), ObjectViewModel(<T>) (LogoFX library, not served).
using System;
using System.ComponentModel;
using System.Linq.Expressions;
using Caliburn.Micro;
using LogoFX.Data;

namespace LogoFX.ViewModels
{
    /// <summary>A view model that wraps one model object and can be selected.</summary>
    public interface IObjectViewModel : INotifyPropertyChanged
    {
        object Model { get; }
        bool IsSelected { get; set; }
    }

    public interface IObjectViewModel<out T> : IObjectViewModel
    {
        new T Model { get; }
    }

    /// <summary>
    /// Screen that wraps a model. DisplayName falls back to the model's text until one is set.
    /// </summary>
    public class ObjectViewModel : Screen, IObjectViewModel, IDisposable
    {
        private object _model;
        private bool _isSelected;
        private string _displayName;
        private bool _isBusy;

        public ObjectViewModel() : this(null) { }

        public ObjectViewModel(object model)
        {
            _model = model;
            // Screen's constructor names the screen after its type; here the model's text is the default.
            _displayName = null;
        }

        public object Model
        {
            get { return _model; }
            protected set
            {
                if (Equals(_model, value))
                    return;
                _model = value;
                NotifyOfPropertyChange(nameof(Model));
                if (_displayName == null)
                    NotifyOfPropertyChange(nameof(DisplayName));
            }
        }

        public virtual bool IsSelected
        {
            get { return _isSelected; }
            set
            {
                if (_isSelected == value)
                    return;
                _isSelected = value;
                NotifyOfPropertyChange(nameof(IsSelected));
            }
        }

        /// <summary>Set while the view model waits for work (the view shows a busy sign).</summary>
        public bool IsBusy
        {
            get { return _isBusy; }
            set
            {
                if (_isBusy == value)
                    return;
                _isBusy = value;
                NotifyOfPropertyChange(nameof(IsBusy));
            }
        }

        public override string DisplayName
        {
            get { return _displayName ?? (_model == null ? GetType().Name : _model.ToString()); }
            set
            {
                _displayName = value;
                NotifyOfPropertyChange(nameof(DisplayName));
            }
        }

        /// <summary>Raises PropertyChanged for the property that () => Name names.</summary>
        protected void OnPropertyChanged<TProperty>(Expression<Func<TProperty>> property)
        {
            NotifyOfPropertyChange(PropertyNames.Of(property));
        }

        public virtual void Dispose()
        {
        }
    }

    /// <summary>Screen that wraps a model of type T.</summary>
    public class ObjectViewModel<T> : ObjectViewModel, IObjectViewModel<T>
    {
        public ObjectViewModel() : base(null) { }

        public ObjectViewModel(T model) : base(model) { }

        public new T Model
        {
            get { return (T)base.Model; }
            protected set { base.Model = value; }
        }
    }
}
