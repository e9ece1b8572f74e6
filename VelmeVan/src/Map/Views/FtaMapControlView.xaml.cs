using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interactivity;
using VelmeVan.Interactivity;
using VelmeVan.Map.ViewModels;

namespace VelmeVan.Map.Views
{
    /// <summary>
    /// The map page. Attached objects of System.Windows.Interactivity take no bindings here, so the
    /// behaviors get the view model's map objects from this code: the dynamic layer's source
    /// (MapDynamicSourceBehavior), the click selection (MapSelectionBehavior) and the best view
    /// (MapBestViewOnItemsAction, run when the view model raises BestViewOnNewItems). Refresh asks
    /// the dynamic layer for its items again.
    /// </summary>
    public partial class FtaMapControlView : UserControl
    {
        private readonly MapDynamicSourceBehavior _pointsSource = new MapDynamicSourceBehavior();
        private readonly MapBestViewOnItemsAction _bestView = new MapBestViewOnItemsAction();
        private readonly CallTrigger _bestViewTrigger = new CallTrigger();
        private FtaMapControlViewModel _viewModel;

        public FtaMapControlView()
        {
            InitializeComponent();
            Interaction.GetBehaviors(PointsLayer).Add(_pointsSource);
            Interaction.GetBehaviors(Map).Add(new MapSelectionBehavior());
            _bestView.MapControl = Map;
            _bestViewTrigger.Actions.Add(_bestView);
            Interaction.GetTriggers(Map).Add(_bestViewTrigger);
            DataContextChanged += OnDataContextChanged;
            Loaded += (s, e) =>
            {
                if (_viewModel != null)
                {
                    _viewModel.OnLoaded();
                }
            };
        }

        private void OnDataContextChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            if (_viewModel != null)
            {
                _viewModel.Refresh -= OnRefresh;
                _viewModel.BestViewOnNewItems -= OnBestViewOnNewItems;
                _viewModel.PropertyChanged -= OnViewModelPropertyChanged;
            }
            _viewModel = e.NewValue as FtaMapControlViewModel;
            if (_viewModel != null)
            {
                _viewModel.Refresh += OnRefresh;
                _viewModel.BestViewOnNewItems += OnBestViewOnNewItems;
                _viewModel.PropertyChanged += OnViewModelPropertyChanged;
            }
            TakeItems();
        }

        private void OnViewModelPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == "MapObjects")
            {
                TakeItems();
            }
        }

        private void TakeItems()
        {
            var items = _viewModel == null ? null : _viewModel.MapObjects;
            _pointsSource.Items = items;
            _bestView.ItemsOnBestView = items;
        }

        private void OnRefresh(object sender, EventArgs e)
        {
            TakeItems();
            PointsLayer.RequestItems();
        }

        private void OnBestViewOnNewItems(object sender, EventArgs e)
        {
            TakeItems();
            _bestViewTrigger.Fire();
        }

        /// <summary>A trigger that this view fires itself.</summary>
        private sealed class CallTrigger : System.Windows.Interactivity.TriggerBase
        {
            public void Fire()
            {
                InvokeActions(null);
            }
        }
    }
}
