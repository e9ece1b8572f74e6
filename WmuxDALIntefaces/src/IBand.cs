/*
 * Models one frequency band as an observable, equatable model: its ID, description, install
 * frequency, switch operation, current and default flags, validity, index and channel manager.
 * Through this interface, BandId, IsCurrent and IsDefault change only by UpdateProperties, and
 * SwitchOperation only by UpdateSwitchOperation.
 */
using System;

using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IBand: LogoFX.Data.IModel, IEquatable<IBand>
    {
        #region Properties

        string BandId { get; }

        string BandDescription { get; set; }

        string InstallFreq { get; }

        BLConsts.eComboSwitchOperations SwitchOperation { get; }

        string FreqId { get; }

        bool IsCurrent { get; }

        bool IsDefault { get; }

        bool IsValid { get; set; }

        int Index { get; set; }

        IChannelManager ChannelManager { get; set; }

        bool UseConfigurationParams { get; set; }
        #endregion Properties

        #region Members's methods

        void UpdateProperties(string bandId, string description, bool isCurrent, bool isDefault);

        void UpdateSwitchOperation(BLConsts.eComboSwitchOperations switchOperation);

        #endregion Members's methods
    }
}
