using LogoFX.Data;

namespace WmuxDALIntefaces.Fta
{
    /// <summary>
    /// Error = 3 is the most severe status, and the ordering is by number.
    /// </summary>
    public enum PostAlignmentReportStatuses
    {
        Unknown = 0,
        OK = 1,
        Warning = 2,
        Error = 3,
    }

    public enum ManualAlignmentActions
    {
        None = 0,
        /// <summary>
        /// Tells the alignment to go back to the 3x3 evaluation stage.
        /// </summary>
        BackTo3x3Evaluation = 1,
        Fix = 2,
    }

    /// <summary>
    /// The post-alignment record that the ODU reports; nothing reads its fields.
    /// </summary>
    public struct pag_odu_alignment_data_struct
    {
    }

    /// <summary>
    /// PostAlignmentData should only be used once IsParsingDone is true.
    /// </summary>
    public class PostAlignmentParseData
    {
        public bool IsParsingDone { get; set; }
        public pag_odu_alignment_data_struct PostAlignmentData { get; set; }
    }
}
