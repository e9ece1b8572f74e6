/*
 * Lets the user activate a license either by typing a key for one device or by choosing a key text
 * file, then passes the request to the data layer and shows the result. ActivateKeyCommand becomes
 * available once either a key or a file path is present. ActivateKey chooses between the two data
 * layer calls using KeyEnabled. Both calls feed one callback, which either shows an error box or
 * opens a LicenseKeySummaryViewModel dialog with the returned activation data.
 */
using System;
using System.Collections.Generic;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.ViewModels;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs;
using System.Windows.Threading;
using System.Windows;
using BraveRo.Dialogs.ViewModels;
using Microsoft.Win32;

namespace PelveTro.Dialogs.ViewModels.LicenseActivation
{
    /// <summary>
    /// Represents license activation UI
    /// </summary>
    public class LicenseActivationViewModel : ObjectViewModel
    {
        private const string FTA_ACTIVATION_CUCCESS = "FTA Activation performed successfully. \nDo you want to activate the FTA feature?";
        /// <summary>
        /// The device that key activation targets; it is also passed on to the summary dialog.
        /// </summary>
        private readonly IDevice m_device;
        private string m_licenseKey = string.Empty;
        private string _licenseKeyFilePath = string.Empty;

        /// <summary>
        /// Handles enable disable of Edit fields
        /// </summary>
        private bool _keyEnabled = true;
        /// <summary>
        /// When true, and the data layer exists, ActivateKey activates the typed key for the
        /// device; otherwise it uses the key file.
        /// </summary>
        public bool KeyEnabled
        {
            get { return _keyEnabled; }
            set
            {
                _keyEnabled = value;
                NotifyOfPropertyChange(() => KeyEnabled);
            }
        }

        /// <summary>
        /// Represents license key
        /// </summary>
        public string LicenseKey
        {
            get
            {
                return m_licenseKey;
            }
            set
            {
                m_licenseKey = value;
                NotifyOfPropertyChange(() => LicenseKey);
            }
        }

        /// <summary>
        /// Represents key file dialog path for key file
        /// </summary>
        public string LicenseKeyFilePath
        {
            get
            {
                return _licenseKeyFilePath;
            }
            set
            {
                _licenseKeyFilePath = value;
                NotifyOfPropertyChange(() => LicenseKeyFilePath);
            }
        }



        #region commands
        /// <summary>
        /// Activate Key command
        /// </summary>
        public ICommand ActivateKeyCommand
        {
            get
            {
                // The command is enabled when either the key or the file path is non-empty; a new
                // command object is built on every read of this property.
                return ActionCommand<Object>.When((a) =>
                                ((!string.IsNullOrEmpty(LicenseKey) || !string.IsNullOrEmpty(LicenseKeyFilePath))))
                                .Do((a) =>
                                {
                                    ActivateKey();
                                });
            }
        }

        /// <summary>
        /// Open Browse file dialog command
        /// </summary>
        public ICommand BrowseFileCommand
        {
            get
            {
                // Always enabled; it only fills LicenseKeyFilePath and does not start activation.
                return ActionCommand<Object>.When((a) => true)
                    .Do((a) =>
                    {
                        // Configure open file dialog box
                        OpenFileDialog dlg = new OpenFileDialog();
                        dlg.DefaultExt = "*.txt"; // Default file extension
                        dlg.Filter = "Text documents (.txt)|*.txt"; // Filter files by extension
                        // The dialog opens in the current user's Personal (Documents) folder.
                        dlg.InitialDirectory = Environment.GetFolderPath(
                                            Environment.SpecialFolder.Personal);

                        // Show open file dialog box
                        bool? result = dlg.ShowDialog();

                        // Process open file dialog box results
                        if (result == true)
                        {
                            string filename = dlg.FileName;
                            // Cancelling the dialog leaves any earlier path in place.
                            LicenseKeyFilePath = filename;
                        }
                    });
            }
        }

        #endregion

        /// <summary>
        /// Creates new instance of LicenseActivationViewModel class with default values.
        /// </summary>
        public LicenseActivationViewModel(IDevice device)
        {
            // Only the device is stored; the key and file path start as empty strings.
            m_device = device;
        }

        /// <summary>
        /// Send activate key to DAL Layer
        /// </summary>
        void ActivateKey()
        {
            try
            {
                // One callback serves both activation paths, so it takes a list of activation
                // results.
                Action<LogoFX.Async.AsyncResponceEventArgs<IList<IActivationData>>> resultCallback =
                    (activationResult) =>
                    {
                        // On error the message box shows the error's Description and no summary
                        // dialog opens.
                        if (activationResult.Error != null)
                        {
                            // The error box is shown through Dispatch.OnUiThread, which places the
                            // UI call on the UI thread.
                            Dispatch.OnUiThread(() =>
                            {
                                MessageBoxViewModel.Show(activationResult.Error.Description, "License Key Error", MessageBoxButton.OK, MessageBoxImage.Error, false);
                            });
                            return;
                        }

						var m_stm = IoC.Get<IWindowManager>();
                        // The summary dialog receives the full response list and the same device.
                        m_stm.ShowDialog(new LicenseKeySummaryViewModel(activationResult.Responce, m_device));
                    };
                // ActivateDevice returns a single result, so it is wrapped in a one-element list
                // with the same Error, letting the shared callback handle both paths alike.
                if (KeyEnabled && IoC.Get<IDataAccess>().DataLayer != null)
                    IoC.Get<IDataAccess>().DataLayer.ActivateDevice(m_device, LicenseKey, e => resultCallback(new LogoFX.Async.AsyncResponceEventArgs<IList<IActivationData>> { Error = e.Error, Responce = new List<IActivationData> { e.Responce } }));
                else
                    IoC.Get<IDataAccess>().DataLayer.ActivateKeyFile(LicenseKeyFilePath, resultCallback);
            }
            catch (Exception ex)
            {
                // Exceptions thrown while starting activation are only logged with their stack
                // trace and message; the user sees nothing.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);

            }
        }
    }
}
