/*
 * Wraps one band for display, carrying the frequency and configuration flags copied from the
 * change-band parameters. It offers a command that refreshes the band through the data layer
 * before opening a configuration dialog, with the dialog type chosen from the band's switch
 * operation. It also exposes the system warning icon as an image.
 */
using System.Windows.Interop;
using System.Windows.Media.Imaging;
namespace PelveTro.Dialogs.ViewModels
{
    using System.Drawing;
    using Caliburn.Micro;
    using LogoFX.Infra;
    using LogoFX.ViewModels;
    using WmuxCommonCS;
    using WmuxDALIntefaces;

    /// <summary>
    /// Represents a specific band
    /// </summary>
    public class BandViewModel : ObjectViewModel<IBand>
    {

        public BandViewModel(IBand band, InitialChangeBandViewModelParams changeBandParams)
            : base(band)
        {
            ShowFrequency = changeBandParams.ShowFrequency;
            SupportConfiguration = changeBandParams.SupportConfiguration;
        }


        public ActionCommand OpenConfigurationCommand
        {
            get
            {
                // The command is enabled only while this band is selected, and a new command
                // object is built on each read of the property.
                return ActionCommand.When(() => IsSelected).Do(() =>
                {
                    // Both branches call UpdateBand first and open the dialog only when its
                    // callback reports true; a Reset switch operation opens the HR configuration
                    // dialog, and any other operation opens the standard one.
                    if (Model.SwitchOperation == BLConsts.eComboSwitchOperations.Reset)
                    {
                        IoC.Get<IDataAccess>().DataLayer.UpdateBand(Model, (args) =>
                        {
                            if (args)
                            {
                                IoC.Get<IWindowManager>().ShowDialog(new BandConfigurationHrViewModel(Model));
                            }
                        });
                    }
                    else
                    {
                        IoC.Get<IDataAccess>().DataLayer.UpdateBand(Model, (args) =>
                        {
                            if (args)
                            {
                                IoC.Get<IWindowManager>().ShowDialog(new BandConfigurationViewModel(Model));
                            }
                        });
                    }
                });
            }
        }

        #region ShowFrequency

        private bool _showFrequency;

        /// <summary>
        /// Get or set whether the band frequency is shown
        /// </summary>
        public bool ShowFrequency
        {
            get
            {
                return _showFrequency;
            }
            set
            {
                _showFrequency = value;
                OnPropertyChanged(() => ShowFrequency);
            }
        }

        #endregion


        #region SupportConfiguration

        private bool _supportConfiguration;

        /// <summary>
        /// Get or set whether the band supports configuration
        /// </summary>
        public bool SupportConfiguration
        {
            get
            {
                return _supportConfiguration;
            }
            set
            {
                _supportConfiguration = value;
                OnPropertyChanged(() => SupportConfiguration);
            }
        }

        #endregion

        #region ImageToDisplay

        public BitmapSource ImageToDisplay
        {
            get {
                // A new BitmapSource is created from the system warning icon on every read;
                // Int32Rect.Empty takes the whole icon and FromEmptyOptions keeps its original
                // size.
                return  Imaging.CreateBitmapSourceFromHIcon(
                    SystemIcons.Warning.Handle,
                    System.Windows.Int32Rect.Empty,
                    BitmapSizeOptions.FromEmptyOptions());
            }
        }
        #endregion
    }
}
