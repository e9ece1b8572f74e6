using System;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// Service, which provides some interface for configuration page.
    /// </summary>
    public interface IConfigurationPagesService : ISingletoneService, IDisposable
    {
        /// <summary>
        /// Shows, if the reset condition tests of allowable channels have been completed.
        /// </summary>
        bool IsResetAllowableChannelsDone { get; set; }

        /// <summary>
        /// Sets to initial state the some context conditions.
        /// For example, IsResetAllowableChannelsDone is the context condition.
        /// </summary>
        void ResetSetConditions();

        /// <summary>
        /// Helper that gives configuration pages access to page data.
        /// </summary>
        IPageDataHelper PageDataHelper { get; set; }

        /// <summary>
        /// Raised when mobility type is changed.
        /// </summary>
        event Action<BLConsts.MobilityTypes> OnMobilityTypeChanged;
        /// <summary>
        /// Raised when mobility registration is finished.
        /// </summary>
        event Action OnMobilityRegistrationFinished;
        /// <summary>
        /// Method that rises when the mobility type is changed.
        /// </summary>
        /// <param name="type">The mobility type.</param>
        void MobilityTypeChanged(BLConsts.MobilityTypes type);
        /// <summary>
        /// Method that rises when mobility registration is finished.
        /// </summary>
        void MobilityRegistrationFinished();
    }
}
