namespace PelveTro.MainScreen.ViewModels
{
    using System;
    using Caliburn.Micro;
    using LogoFX.Core;
    using LogoFX.Client.Mvvm.ViewModel;
    using WmuxDALIntefaces;
    using PelveTro.Extensions;
    using PelveTro.Dialogs.ViewModels;
    using WmuxCommonCS;
    using BraveRo.Dialogs.ViewModels;
    using System.Windows;
    using LogoFX.Infra;

    /// <summary>
    ///   Cpe View Model.
    /// </summary>
    public class CpeViewModel : DeviceViewModel<IDevice>, IHaveHelpId, IHaveIndex
    {
        private CpeCardViews _cpeViewMode;
        private double _transformIndex;
        private int _index;

        public IDevice Bts { get; private set; }

        /// <summary>
        ///   Device View Model
        /// </summary>
        /// <param name = "device">Device object</param>
        public CpeViewModel(IDevice device)
            : base(device)
        {
            TransformIndex = 1;

            // Bts stays null unless the data layer is a sector.
            if (IoC.Get<IDataAccess>().DataLayer is ISector)
            {
                Bts = IoC.Get<IDataAccess>().Sector.Bts;
            }

            // This overwrites the view mode that the TransformIndex assignment above has just set,
            // so the stored setting takes precedence at start-up.
            _cpeViewMode = m_settings.CpeViewMode;
        }

        #region IHelpId Members
        public string HelpID
        {
            get { return this.GetType().ToString(); }
        }
        #endregion

        /// <summary>
        ///   View Command
        /// </summary>
        public Object NormalCardCpeView { get; set; }

        /// <summary>
        ///   Large Cpe View
        /// </summary>
        public Object LargeCardCpeView { get; set; }

        /// <summary>
        ///   Cpe View Mode. Toggle between normal and large cpe view.
        /// </summary>
        public CpeCardViews CpeViewMode
        {
            get
            {
                return _cpeViewMode;
            }

            set
            {
                _cpeViewMode = value;
                NotifyOfPropertyChange(() => CpeViewMode);
            }
        }

        /// <summary>
        ///   Cpe Display slider index.
        /// </summary>
        public double TransformIndex
        {
            get
            {
                return _transformIndex;
            }

            set
            {
                // The threshold is 1.5: for example 1.0 gives Normal, 1.5 is still Normal, and 1.6
                // gives Large. There is no property-change notification for the index itself.
                _transformIndex = value;
                if (_transformIndex <= 1.5)
                {
                    CpeViewMode = CpeCardViews.Normal;
                }

                if (_transformIndex > 1.5)
                {
                    CpeViewMode = CpeCardViews.Large;
                }
            }
        }

        /// <summary>
        ///   index of current bind.
        ///   is used to preserve unicity of collection.
        /// </summary>
        public int Index
        {
            get
            {
                return _index;
            }

            set
            {
                _index = value;
                // This raises a change through OnPropertyChanged, while CpeViewMode uses
                // NotifyOfPropertyChange.
                OnPropertyChanged(() => Index);
            }
        }

        /// <summary>
        ///   The HSU's own commands (its command service, as the map's markers get it), the menu of its row in the grid.
        /// </summary>
        public System.Collections.Generic.IList<ICommandItem> CommandsList
        {
            get
            {
                if (m_commandsService == null && Model is ICpeRemote)
                {
                    m_commandsService = IoC.Get<IServiceLocator>().ServiceFactory<ICommandsServiceFactory>().CreateInstance<ICpeRemote>(Model);
                }

                return m_commandsService == null ? null : m_commandsService.CommandsList;
            }
        }

        public override void Dispose()
        {
            // Only MapData is released here; base.Dispose is not called.
            if (MapData != null)
            {
                MapData.Dispose();
            }
        }
    }
}
