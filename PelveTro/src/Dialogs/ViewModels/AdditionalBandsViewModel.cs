/*
 * Helps a user request extra bands. On activation it gathers every device's product serial number
 * from the data layer into one newline-separated string. That string can be copied to the
 * clipboard, and the licence key site URL from the runtime settings can be opened.
 */
using System;
using System.Diagnostics;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    public class AdditionalBandsViewModel : Screen
    {
        private string _serials;

        public string ExplainationText
        {
            get
            {
                return GlobalResource.LicenseKeyAdditionalBandsExplanation;
            }
        }

        public string LicenseKeySiteUrl
        {
            get
            {
                // The URL is resolved from the IoC container on each read, not cached.
                return IoC.Get<IRuntimeSettings>().LicenseKeySiteUrl;
            }
        }

        public string Serials
        {
            get
            {
                return _serials;
            }
            set
            {
                _serials = value;
                NotifyOfPropertyChange(() => Serials);
            }
        }

        #region Properties

        /// <summary>
        /// Gets help file ID.
        /// </summary>
        public string HelpID
        {
            // Returns the full type name, namespace included.
            get { return GetType().ToString(); }
        }

        #endregion // Properties

        public ICommand CancelCommand
        {
            get { return ActionCommand.Do(TryClose); }
        }

        public ICommand NavigateToLinkCommand
        {
            get { return ActionCommand.Do(Navigate); }
        }

        public ICommand CopyToClipboardCommand
        {
            get { return ActionCommand.Do(CopyToClipboard); }
        }

        private void Navigate()
        {
            Process.Start(new ProcessStartInfo(LicenseKeySiteUrl));
        }

        private void CopyToClipboard()
        {
            // A null Serials is copied as an empty string.
            Clipboard.SetData(DataFormats.Text, Serials ?? string.Empty);
        }

        protected override void OnActivate()
        {
            // The base activation runs before DisplayName and Serials are set.
            base.OnActivate();
            DisplayName = "Add Bands";

            var serialsList =
                IoC.Get<IDataAccess>().DataLayer.GetDevicesProperties(d => true, d => d.Product.SerialNumber).ToList();

            // With no devices the method returns early and Serials is left unchanged.
            if (serialsList.Count == 0)
            {
                return;
            }

            var sb = new StringBuilder();
            // Every entry but the last is appended with a trailing newline when it is non-empty,
            // and the last is appended without one, so ["A", "", "B"] becomes "A", a newline, then
            // "B".
            for (var i = 0; i < serialsList.Count() - 1; i++)
            {
                if (!string.IsNullOrEmpty(serialsList[i]))
                {
                    sb.Append(serialsList[i]).Append(Environment.NewLine);
                }
            }

            sb.Append(serialsList[serialsList.Count() - 1]);

            Serials = sb.ToString();
        }
    }
}
