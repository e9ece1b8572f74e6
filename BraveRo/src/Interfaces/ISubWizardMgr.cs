using System.Windows.Forms;
using WmuxBusinessLogic;
using WmuxCommonCS;
using WmuxDALCommon;
using ZedGraph;

namespace BraveRo.Interfaces
{
    /// <summary>
    /// Subwizard interface.
    /// </summary>
    public interface ISubWizardMgr
    {
        /// <summary>
        /// Gets the operation.
        /// </summary>
        WmuxCommonCS.GlobalConsts.eOperation Operation { get; }

        /// <summary>
        /// Update wizard buttons.
        /// </summary>
        void UpdateWizardButtons(object sender, bool backEnabledState, bool nextEnabledState, bool cancelEnabledState);

        /// <summary>
        /// Set state for all controls.
        /// </summary>
        /// <param name="bEvaluated">True for set controls to evaluated mode, False otherwise.</param>
        /// <param name="bForced">True for force mode.</param>
        void BarConditions(bool bEvaluated = false, bool bForced = false);

        /// <summary>
        /// Should be called when hss configuration changed.
        /// </summary>
        /// <param name="localDesiredHSSOperatingState">My local side HSS Operating State.</param>
        /// <param name="remoteDesiredHSSOperatingState">My remote side HSS Operating State.</param>
        /// <param name="desiredRFPValue">Desired remote power level.</param>
        void HSSConfigurationChanged(
            WmuxCommonCS.GlobalConsts.eHSSOperatingStates localDesiredHSSOperatingState,
            WmuxCommonCS.GlobalConsts.eHSSOperatingStates remoteDesiredHSSOperatingState,
            WmuxCommonCS.GlobalConsts.eHSSExtPulseTypes desiredRFPValue);

        /// <summary>
        /// Gets read only mode flag.
        /// </summary>
        bool ReadOnlyMode { get; }

        /// <summary>
        /// Gets Master ODU reflector.
        /// </summary>
        WmuxBusinessLogic.CODUReflectionObj MasterODUReflector { get; }

        /// <summary>
        /// Gets all info about ODUs.
        /// </summary>
        WmuxCommonCS.Info Info { get; }
    }
}
