/*
 * Dialog view model for viewing and setting a device's real-time clock. On construction and on
 * refresh it loads the date and time from either the device or the local computer clock. When it
 * reads the device, it keeps that value as the baseline for change detection. OK merges the
 * separate Date and Time values, sends them to the device only if they differ from the baseline,
 * and closes the dialog without waiting for the device's reply.
 */
using System;
using System.Windows;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;
using MibAttributes = WmuxDALIntefaces.MibAttributes;

namespace PelveTro.Dialogs.ViewModels
{
    internal class ChangeDateAndTimeViewModel : Screen
    {
        private const string CURRENT_FORM_TITLE = "Change Date & Time";

        private readonly IDevice _device;

        private DateTime _date;
        private DateTime _time;
        /// <summary>
        /// Baseline for IsClockDirty; it is set only on a device read, so switching to computer
        /// time still compares against the last device value.
        /// </summary>
        private DateTime _initialTime;

        private bool _isComputerTime;

        public ChangeDateAndTimeViewModel(IDevice device)
        {
            _device = device;

            ToUpdate();
        }

        #region Properties

        public DateTime Date
        {
            get { return _date; }
            set
            {
                _date = value;
                NotifyOfPropertyChange(() => Date);
            }
        }

        public DateTime Time
        {
            get { return _time; }
            set
            {
                _time = value;
                NotifyOfPropertyChange(() => Time);
            }
        }

        public DateTime NewDateAndTime
        {
            // The day comes from Date and hours, minutes and seconds from Time, so milliseconds
            // are dropped; a Time of 14:05:09.750 yields 14:05:09.
            get { return new DateTime(Date.Year, Date.Month, Date.Day, Time.Hour, Time.Minute, Time.Second); }
        }

        public bool IsComputerTime
        {
            get { return _isComputerTime; }
            set
            {
                _isComputerTime = value;
                // The field is stored before the reload because ToUpdate branches on
                // IsComputerTime.
                ToUpdate();
                NotifyOfPropertyChange(() => IsComputerTime);
            }
        }

        public bool IsClockDirty
        {
            get { return !NewDateAndTime.Equals(_initialTime); }
        }

        #endregion

        #region Commands

        public ICommand OkCommand
        {
            get { return ActionCommand.Do(OnOkPressed); }
        }

        public ICommand CancelCommand
        {
            get { return ActionCommand.Do(Cancel); }
        }

        public ICommand RefreshCommand
        {
            get { return ActionCommand.Do(OnRefresh); }
        }

        #endregion
        
        private void ToUpdate()
        {
            try
            {
                if (IsComputerTime)
                {
                    Date = Time = DateTime.Now;
                }
                else
                {
                    // A failed device read is only logged, leaving the previous Date, Time and
                    // baseline in place.
                    _initialTime = Date = Time = _device.DateTimeParams.RealDateTime;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private void OnRefresh()
        {
            ToUpdate();
        }

        private void OnOkPressed()
        {
            try
            {
                // The octet encoding is built before the dirty check, so an encoding exception
                // skips the send but still closes the dialog.
                var hexData = GlobalMethods.ConvertDateToOctet(Convert.ToDateTime(NewDateAndTime));

                if (IsClockDirty)
                {
                    _device.SetHexDataRequest(BLConsts.eMPBLInterrupts.BLInterruptDeviceOptionsChanged,
                        MibAttributes.RealTimeAndDate,
                        0, hexData,
                        res =>
                        {
                            // This runs when the device replies; by then the dialog may already be
                            // closed, so failures surface only through the log and a message box.
                            if (res == null || res.Error != null)
                            {
                                ErrorLogger.addToLog(DisplayName, res == null ? string.Empty : res.Error.Exception.ToString());
                                MessageBoxViewModel.Show(GlobalResource.SetCouldNotBePerformedMsg, DisplayName, MessageBoxButton.OK, MessageBoxImage.None, false, null);
                            }
                        });
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            finally
            {
                // Runs even after an exception, so OK always closes the dialog.
                TryClose();
            }
        }

        private void Cancel()
        {
            TryClose();
        }

        protected override void OnActivate()
        {
            base.OnActivate();
            DisplayName = CURRENT_FORM_TITLE;
        }
    }
}
