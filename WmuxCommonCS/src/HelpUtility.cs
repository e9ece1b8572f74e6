// Missing piece of the project, written from its callers (019 CBLController.InitHelp, 011/025 help
// buttons): where the help files of the two product families are; the controller fills them from
// the product-information file at start.
namespace WmuxCommonCS
{
    public static class HelpUtility
    {
        /// <summary>Help file of the point-to-point products ("&lt;NoFile&gt;" or empty: none).</summary>
        public static string HelpPath { get; set; }

        /// <summary>Help file of the point-to-multipoint (5K) products.</summary>
        public static string HelpPath5K { get; set; }

        /// <summary>Opens the help topic of the control (the ContextHelpID of it or of the nearest
        /// parent that has one) in the help file of the product family (p_5K: point-to-multipoint).
        /// With no help file it logs and opens nothing. (Written from the callers in 011 and 025.)</summary>
        public static void ShowContextHelp(System.Windows.Forms.Control p_control, bool p_5K)
        {
            string file = p_5K ? HelpPath5K : HelpPath;
            if (string.IsNullOrEmpty(file) || file == "<NoFile>" || !System.IO.File.Exists(file))
            {
                ErrorLogger.addToLog("HelpUtility.ShowContextHelp", "No help file: " + file);
                return;
            }
            string topic = null;
            for (System.Windows.Forms.Control c = p_control; c != null && topic == null; c = c.Parent)
            {
                IContextHelp help = c as IContextHelp;
                if (help != null) topic = help.ContextHelpID;
            }
            if (string.IsNullOrEmpty(topic))
                System.Windows.Forms.Help.ShowHelp(p_control, file);
            else
                System.Windows.Forms.Help.ShowHelp(p_control, file, System.Windows.Forms.HelpNavigator.KeywordIndex, topic);
        }
    }
}
