
/*
 * Supplies string titles for performance columns: integrity, date and time, the UAS, ES, SES and
 * BBE counters, RSL and TSL limits and thresholds, BBER, received and transmitted megabytes,
 * capacity and traffic thresholds, and active seconds. UpdateTitle takes a thresholds object.
 */
namespace WmuxDALIntefaces
{
    public interface IPmTitleProvider
    {
        string Integrity { get; }

        string DateAndTime { get; }

        string UAS { get; }
        string ES { get; }
        string SES { get; }

        string BBE { get; }

        string MinRSL { get; }
        string MaxRSL { get; }
        string RSLThresh1 { get; }
        string RSLThresh2 { get; }

        string MinTSL { get; }
        string MaxTSL { get; }
        string TSLThresh { get; }

        string BBERThresh { get; }

        string RxMBytes { get; }
        string TxMBytes { get; }

        string CapacityThresh { get; }

        string TrafficThresh { get; }
        string ActiveSeconds { get; }
        void UpdateTitle(IThresholds thresh);

        /// <summary>
        /// The delimiter defaults to a tab, as in the manager's save and table methods.
        /// </summary>
        string TitleToString(bool foolTable, string delimeter="\t");
    }
}
