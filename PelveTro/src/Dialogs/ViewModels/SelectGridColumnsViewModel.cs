/*
 * Dialog for choosing columns, which works in one of two modes fixed by the constructor flag:
 * visible grid columns through the grid column visibility service, or monitor-file headers through
 * the data layer's MonitorFileHelper. The constructor asks the chosen source for its list, and a
 * callback stores the list in ColumnItems. OkCommand hands ColumnItems back to the same source and
 * closes the dialog. CancelCommand closes it without sending anything.
 */
using System.Collections.Generic;

using Caliburn.Micro;

using WmuxCommonCS;

using WmuxDALIntefaces.Interfaces;

namespace PelveTro.Dialogs.ViewModels
{
    internal class SelectGridColumnsViewModel : Screen
    {
        #region Properties

        #region List of headers

        private List<IGridColumn> _columnItems;

        public List<IGridColumn> ColumnItems
        {
            get
            {
                return _columnItems;
            }
            set
            {
                _columnItems = value;
                NotifyOfPropertyChange(() => ColumnItems);
            }
        }

        #endregion

        #region Notification Text

        public string NotificationText { get; private set; }

        #endregion

        #endregion

        #region Data Members

        /// <summary>
        /// Set only in the constructor; picks the load source, the save target and the titles shown
        /// in OnActivate.
        /// </summary>
        private bool _openedFromGrid;

        public SelectGridColumnsViewModel(bool fromGrid)
        {
            _openedFromGrid = fromGrid;
            if (fromGrid)
            {
                // ColumnItems raises a change notification when set, so the list shows whenever
                // the callback delivers it.
                IoC.Get<WmuxDALIntefaces.IServiceLocator>().ServiceFactory<WmuxDALIntefaces.ISingletoneServiceFactory>().
                    Service<WmuxDALIntefaces.IGridColumnsVisibilityService>().
                    ColumnsSelectionScreenOpened(delegate(List<IGridColumn> list) { ColumnItems = list; }, true);
            }
            else
            {
                // With no data layer, ColumnItems stays null and only an error is logged.
                if (IoC.Get<WmuxDALIntefaces.IDataAccess>().DataLayer != null)
                {
                    IoC.Get<WmuxDALIntefaces.IDataAccess>().DataLayer.MonitorFileHelper.SelectedHeadersRequest(delegate(List<IGridColumn> list) { ColumnItems = list; });
                }
                else
                {
                    ErrorLogger.addToLog("Can not retrieve headers. Data layer not initialized", "SelectGridColumnsViewModel() c-tor", LogLevel.Error);
                }
            }
        }

        #endregion
        #region Methods

    /// <summary>
    /// Called when activating.
    /// </summary>
    protected override void OnActivate()
    {
      // NotificationText has no change notification, so its value is whatever was assigned when a
      // binding reads it.
      if (_openedFromGrid)
      {
        DisplayName = "Select Columns";
        NotificationText = "Select the columns to be displayed.";        
      }
      else
      {
        DisplayName = "Select Monitor File Data";
        NotificationText = "Select the columns to be written to file.";
      }
    }

    /// <summary>
    /// Cancels the command.
    /// </summary>
    public void CancelCommand()
    {
      // Nothing is sent back, in either mode.
      TryClose();
    }

        /// <summary>
        /// Oks the command.
        /// </summary>
        public void OkCommand()
        {
            // Saves to the source chosen in the constructor; the dialog closes even when the data
            // layer is null and nothing was saved.
            if (_openedFromGrid)
            {
                IoC.Get<WmuxDALIntefaces.IServiceLocator>().ServiceFactory<WmuxDALIntefaces.ISingletoneServiceFactory>().
                    Service<WmuxDALIntefaces.IGridColumnsVisibilityService>().
                    ColumnsSelectionScreenClosed(ColumnItems, _openedFromGrid);
            }
            else
            {
                if (IoC.Get<WmuxDALIntefaces.IDataAccess>().DataLayer != null)
                {
                    IoC.Get<WmuxDALIntefaces.IDataAccess>().DataLayer.MonitorFileHelper.UpdateSelectedHeaders(ColumnItems);
                }
                else
                {
                    ErrorLogger.addToLog("Can not update headers. Data layer null", "OkCommand", LogLevel.Error);
                }
            }
            TryClose();
        }

        #endregion
    }
}
