/*
 * Collects enumerations and constants, grouped in regions for the editor, message boxes, timed
 * message boxes, culture and access buttons; it holds no state or logic.
 */
using System.Windows.Forms;
using WmuxCommonCS;

namespace BraveRo
{
    public sealed class UIConsts
    {
        #region Editor

        public enum MapMouseDragModeOptions { Pan, Zoom, Selection, Edit };
        public enum MainScreenViewModes { None, Map, Grid, Cards };

        #endregion Editor

        #region TO REPLACE

        public const int TAB_LENGTH = 4;
        public const int DEFAULT_FRAME_CYCLE_LENGTH = 1001;
        /// <summary>
        /// Equals 2^32 − 1, the largest unsigned 32-bit value, and is typed long because it exceeds
        /// the range of int.
        /// </summary>
        public const long MAX_UINT = 4294967295;

        #endregion TO REPLACE

        #region MessageBoxEx

        public enum MessageBoxExIcon
        {
            None = 0,
            Asterisk = 1,
            Error = 2,
            Exclamation = 3,
            Hand = 4,
            Information = 5,
            Question = 6,
            Stop = 7,
            Warning = 8,
            /// <summary>
            /// Shares the value 8 with Warning, so converting 8 back to a name may give either one.
            /// </summary>
            EX_SYSTEM_WARNING = Warning
        }

        #endregion MessageBoxEx

        #region Timed MessageBox

        public enum TimeoutResult
        {
            Default,
            Cancel,
            Timeout
        }

        public const string TIMEOUT = "Timeout";

        #endregion Timed MessageBox

        #region Culture

        public const string DEFAULT_CULRUTE_DISPLAY_NAME = "English";

        #endregion Culture

        #region AccessButton

        public enum eNodesNames
        {
            /// <summary>
            /// Values start at 0 and rise by one in order, so eRadar is 14; inserting or reordering
            /// names changes every later value.
            /// </summary>
            eSystem = 0,
            eAirInterface,
            eTxPower,
            eHss,
            eManagement,
            eInventory,
            eSecurity,
            eDateTime,
            eAdvanced,
            eEthernet,
            eServices,
            eExtAlarms,
            eOperations,
            eGSS,
            eRadar,
        }

        public const string CHANNEL_SELECTION_OTHER = "Other";

        #endregion AccessButton
    }
}
