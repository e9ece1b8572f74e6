/*
 * Dialog that collects a free-text event description and turns it into one comma-separated monitor
 * sample line. On activation it takes a sample dictionary from the CPE data layer, and closes at
 * once if that layer is missing. OK escapes the text, stores it and a fixed name in the sample,
 * and joins all values into EventData. The caller reads IsUserAccepted and EventData after the
 * dialog closes.
 */
using System.Collections.Generic;
using System.Text;
using System.Windows;
using System.Windows.Input;
using Caliburn.Micro;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;
using LogoFX.Infra;

namespace PelveTro.Dialogs.ViewModels
{
    public class UserEventDescriptionViewModel : Screen
    {
        #region constants

        const string EVENT_DESCRIPTION = "Event description";

        #endregion

        #region Members

        private string _eventData;
        private ICpeDataLayer _dataLayer;
        private Dictionary<string, string> _monitorSample;

        #endregion

        #region Properties

        public bool IsUserAccepted { get; private set; }

        public string EventData
        {
            get { return _eventData; }
            set
            {
                _eventData = value;
                NotifyOfPropertyChange(() => EventData);
            }
        }

        #endregion

        #region Commands

        public ICommand OkCommand
        {
            // Each read returns a new command.
            get { return ActionCommand.Do(ApplyAction);}
        }

        public ICommand CancelCommand
        {
            get { return ActionCommand.Do(TryClose);}
        }

        #endregion

        protected override void OnActivate()
        {
            // Reset on each activation, so only an OK in this session counts as accepted.
            IsUserAccepted = false;
            DisplayName = EVENT_DESCRIPTION;
            _dataLayer = IoC.Get<IDataAccess>().CpeDataLayer;

            if (_dataLayer == null)
            {
                MessageBoxViewModel.Show("Internal error: Wrong data layer", EVENT_DESCRIPTION, MessageBoxButton.OK);
                TryClose();
                return;
            }
            _monitorSample = _dataLayer.OutputMonitorSample();
        }

        private void ApplyAction()
        {
            IsUserAccepted = true;
            // Commas and line breaks are replaced with tokens so the text cannot split the
            // comma-separated line. For example, "a,b" becomes "a%COMMA%b".
            EventData = (EventData ?? string.Empty).Replace(",", "%COMMA%").Replace(System.Environment.NewLine, "%RETURN%");
            _monitorSample["Name (HSU)"] = "UserEventData";
            _monitorSample["Name (HBS)"] = EventData;
            var sampleLine = new StringBuilder();
            // Each value is followed by a comma, so values "x" and "y" give "x,y,". Order follows
            // the dictionary's enumeration.
            foreach (string value in _monitorSample.Values)
            {
                sampleLine.Append(value).Append(",");
            }
            // After OK, EventData holds the whole sample line rather than the typed text.
            EventData = sampleLine.ToString();
            TryClose();
        }
    }
}
