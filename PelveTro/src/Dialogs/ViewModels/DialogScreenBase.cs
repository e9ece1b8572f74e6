/*
 * Base for dialog screens that hold table items and can export them to a file. Subclasses supply
 * the default file name and fill both Items and m_origItems: SaveToFile checks Items for data, but
 * FlushDataToFile writes m_origItems. SaveToFile shows the save dialog, maps the chosen filter to
 * a delimiter and passes both to FlushDataToFile, which writes a title line followed by each
 * item's raw string. When the screen closes, a keyed window is first closed through the window
 * factory.
 */
using System;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Windows;
using Caliburn.Micro;
using Microsoft.Win32;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
    internal abstract class DialogScreenBase<T> : Screen where T : ITableDataItem
    {
        protected readonly string DEVICE_TITLE;

        protected const string REPORT_FILE_EXTENSION = "txt";
        /// <summary>
        /// The order of entries fixes FilterIndex: 1 is CSV, 2 is txt and 3 is xls. The switch in
        /// SaveToFile depends on this order.
        /// </summary>
        protected const string REPORT_FILTER = "Table (Comma separated value) (*.csv)|*.csv|Text file (Tab delimited) (*.txt)|*.txt|Table (Tab delimited) (*.xls)|*.xls";

        protected readonly IDevice m_device;

        protected bool m_isOnTop;
        protected bool m_isBusy;

        protected ITableDataList<T> m_origItems;

        private WindowKey _windowKey;
        private IRuntimeSettings _settings;

        protected DialogScreenBase(IDevice device, WindowKey key)
        {
            m_device = device;
            _windowKey = key;
            _settings = IoC.Get<IRuntimeSettings>();

            // The title is read once from the runtime settings and cannot change afterwards.
            DEVICE_TITLE = _settings.GetDeviceTitle(device); 
        }

        public bool IsBusy
        {
            get { return m_isBusy; }
            set
            {
                m_isBusy = value;
                NotifyOfPropertyChange(() => IsBusy);
            }
        }

        public bool IsOnTop
        {
            get { return m_isOnTop; }
            protected set
            {
                m_isOnTop = value;
                NotifyOfPropertyChange(() => IsOnTop);
            }
        }

        public ObservableCollection<T> Items { get; protected set; }

        protected abstract string GetSaveFileName();

        protected void UnableToCommunicateMesage()
        {
            // "WMU-X is unable to communicate with device"
            MessageBoxViewModel.Show(GlobalResource.genMsg_WmuxUnableToCommunicate,
                                             DisplayName,
                                             MessageBoxButton.OK,
                                             MessageBoxImage.Asterisk);
        }

        protected void NoDataToSaveMessage()
        {
            MessageBoxViewModel.Show("No data to save to file.",
                                             DisplayName,
                                             MessageBoxButton.OK,
                                             MessageBoxImage.Asterisk);
        }

        protected void InvalidFileNameMesage()
        {
            MessageBoxViewModel.Show(GlobalResource.frmHistoryEventsMsg_InvalidFile,
                                             DisplayName,
                                             MessageBoxButton.OK,
                                             MessageBoxImage.Asterisk);
        }

        protected virtual void SaveToFile(string delimeter = "\t")
        {
            if (Items.Count == 0)
            {
                NoDataToSaveMessage();
                return;
            }

            var sfd = new SaveFileDialog();

            // File name
            var dir = GetSaveFileName();

            sfd.Title = DisplayName;
            sfd.CheckFileExists = false;
            sfd.Filter = REPORT_FILTER;
            sfd.FileName = GlobalMethods.SanitizeFilename(dir, "_");
            sfd.DefaultExt = REPORT_FILE_EXTENSION; // Default file extension
            sfd.AddExtension = true; // Add extension 
            // The dialog starts in the user's Personal folder. RestoreDirectory puts the process's
            // current directory back after the dialog closes.
            sfd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            sfd.RestoreDirectory = true;

            // Show save file dialog box
            var result = sfd.ShowDialog();

            // Process save file dialog box results
            if ((result != true) || (Items.Count == 0))
            {
                return;
            }

            if (sfd.FileName.Equals(""))
            {
                InvalidFileNameMesage();
            }

            // FilterIndex is 1-based. CSV uses a comma and both other filters use a tab, replacing
            // whatever delimiter was passed in.
            switch (sfd.FilterIndex)
            {
                case 1:
                    delimeter = ",";
                    break;
                case 2:
                    delimeter = "\t";
                    break;
                case 3:
                    delimeter = "\t";
                    break;
            }

            FlushDataToFile(sfd.FileName, delimeter);
        }

        protected virtual void FlushDataToFile(string fileName, string delimeter)
        {
            var sb = new System.Text.StringBuilder();
            StreamWriter outputStream = null;

            try
            {
                // The title line is added before any item rows, using the same delimiter.
                sb.Append(m_origItems.GetTitle(delimeter));

                m_origItems.ForEach(a => sb.Append(a.ToRawString(delimeter)));

                // When the file name is empty, the text is still built but nothing is written.
                if (!string.IsNullOrEmpty(fileName))
                {
                    outputStream = new StreamWriter(fileName);
                    outputStream.Write(sb.ToString());

                    Directory.SetCurrentDirectory("C:\\");
                }
            }
            catch (Exception ex)
            {
                // Exceptions are logged and not rethrown, so the caller is not told that the save
                // failed.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            finally
            {
                // Closing the writer here flushes the written text on both the success and the
                // failure path.
                if (outputStream != null) outputStream.Close();
            }
        }

        public override void CanClose(Action<bool> callback)
        {
            // The factory is asked to close the window only when the key is set; the base close
            // check runs either way.
            if (_windowKey.IsKey)
            {
                var factory = IoC.Get<IWindowFactory>();
                factory.CloseWindow(_windowKey);

            }
            base.CanClose(callback);
        }
    }
}
