// Written for the build (no file of the project held it): ComboSite, the state frmComboConfig
// keeps per site during a band change: whether the switch is allowed, and the started, finished
// and updated flags of the operation.
using WmuxCommonCS;

namespace BraveRo
{
    internal class ComboSite
    {
        public ComboSite()
        {
            Clear();
        }

        public BLConsts.eComboSwitchOperations SwitchOperation { get; set; }
        public bool Started { get; set; }
        public bool Finished { get; set; }
        /// <summary>The site's combo data has been read (the name is the code's).</summary>
        public bool Udated { get; set; }

        public void Clear()
        {
            SwitchOperation = default(BLConsts.eComboSwitchOperations);
            Started = false;
            Finished = false;
            Udated = false;
        }
    }
}
