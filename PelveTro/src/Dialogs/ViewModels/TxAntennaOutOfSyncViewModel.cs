/*
 * Antenna page whose InitialValues setter discards the value, so the page base never receives
 * initial antenna values through it.
 */
namespace PelveTro.Dialogs.ViewModels
{
    using System.Collections.Generic;
    using LogoFX.Data;
    using WmuxCommonCS;
    using WmuxDALCommon;
    using WmuxDALIntefaces;

    internal class TxAntennaOutOfSyncViewModel : TxAntennaPageBase
    {
        internal override Dictionary<BLConsts.eConfigPages, IModel> InitialValues
        {
            set { }
        }

        public TxAntennaOutOfSyncViewModel(IDevice device) : base(device)
        {
        }
    }
}
