/*
 * Wraps one row of an editable channel list, holding the row's 1-based position, its frequency and
 * a reference to the shared list of default frequencies offered in the row's selector. The row
 * changes nothing itself: a frequency change and a delete request are passed to the owner through
 * the two public callbacks, with the position converted to a 0-based index. A callback that has
 * not been assigned is skipped, so a row created before its owner wires the callbacks reports
 * nothing.
 */
using LogoFX.Infra;
using System;
using LogoFX.ViewModels;
using System.Windows.Input;
using System.Collections.Generic;

using System.ComponentModel;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Represents one item in the channels list view.
    /// </summary>
    public class ChannelItemViewModel : ObjectViewModel, IDataErrorInfo
    {
        /// <summary>
        /// save channels List item index
        /// </summary>
        int _channelIndex;
        /// <summary>
        /// Exposed as 1-based: both callbacks receive this value minus one, so a row with
        /// ChannelIndex 3 reports index 2.
        /// </summary>
        public int ChannelIndex
        {
            get
            {
                return _channelIndex;
            }
            set
            {
                _channelIndex = value;
                NotifyOfPropertyChange(() => ChannelIndex);
            }
        }

        /// <summary>
        /// Channel frquency holder.
        /// </summary>
        double _currentChannel = 0;
        public double CurrentChannel
        {
            get
            {
                return _currentChannel;
            }
            set
            {
                _currentChannel = value;
                NotifyOfPropertyChange(() => CurrentChannel);
                // Runs on every set, even when the value is unchanged, so the owner sees each
                // write from the view.
                OnChangeComboBox();
            }
        }

        /// <summary>
        /// Default channel list values.
        /// </summary>
        IList<double> m_defaultChannelList;
        public IList<double> DefaultChannelList
        {
            get
            {
                return m_defaultChannelList;
            }
        }

        /// <summary>
        /// Assigned by the owner; receives this row and the 0-based index that the delete command
        /// was given.
        /// </summary>
        public Action<ChannelItemViewModel, int> onDeleteItem;

        /// <summary>
        /// Assigned by the owner; receives the 0-based row index and the new frequency.
        /// </summary>
        public Action<int, double> onChangeFrequency;

        /// <summary>
        /// Delete item command.
        /// </summary>
        public ICommand DeleteRaw
        {
            get
            {
                // A new command is built on each read; its int parameter, not ChannelIndex, is the
                // index passed on, minus one.
                return ActionCommand<int>.Do(DeleteRawFromDynamicChannelList);
            }
        }

        /// <summary>
        /// The Constructor.
        /// </summary>
        public ChannelItemViewModel(int channelIndex, double channel, IList<double> channelList)
        {
            ChannelIndex = channelIndex;
            // Goes through the property, but onChangeFrequency is still null in a new object, so
            // construction fires no callback.
            CurrentChannel = channel;
            // Keeps the caller's list reference; the property exposes it without a setter.
            m_defaultChannelList = channelList;
        }

        /// <summary>
        /// Change value code.
        /// </summary>
        void OnChangeComboBox()
        {
            if (onChangeFrequency != null)
            {
                onChangeFrequency(ChannelIndex - 1, CurrentChannel);
            }
        }

        /// <summary>
        /// Delete item.
        /// </summary>
        /// <param name="index"></param>
        void DeleteRawFromDynamicChannelList(int index)
        {
            if (onDeleteItem != null)
            {
                onDeleteItem(this, index-1);
            }
        }

        #region IDataErrorInfo

        /// <summary>
        /// Always empty, so WPF validation never reports a row-level error.
        /// </summary>
        public string Error
        {
            get
            { return String.Empty; }
        }

        /// <summary>
        /// Returns an empty string for every column name, which WPF treats as valid input.
        /// </summary>
        public string this[string columnName]
        {
            get
            { return String.Empty; }
        }

        #endregion
    }
}
