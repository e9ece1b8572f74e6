/*
 * Contract for the field-test configuration. It holds the spectrum and throughput test switches,
 * durations, frequency ranges and lists, alignment and link targets, and validity flags for the
 * alignment and commission data. CreateRevertableData, RevertLastChanges and ResetDefaults let a
 * caller undo or reset the user's edits.
 */
using System.Collections.Generic;
using LogoFX.Data;
using System.Collections.ObjectModel;
using LogoFX.Async;
using WmuxDALIntefaces.DebugTools;

namespace WmuxDALIntefaces.Fta
{
    public interface IFtaConfigHelper : IModel
    {
        bool IsSpectrumTestEnabled { get; set; }
        bool IsTputTestEnabled { get; set; }
        bool IsHighResolution { get; }
        bool IsConfigurationValid { get; }
        int TputTestStep { get; set; }
        int SpectrumTestDuration { get; set; }
        int TotalTestDuration { get; }
        int AlignmentCbw { get; }
        int BestChannelsSamplesCount { get; }
        int CommissionTestDuration { get; set; }
        double UpLinkTarget { get; }
        double DownlinkTarget { get; }
        /// <summary>
        /// The start, stop and alignment frequencies are settable, while MinFrequency, MaxFrequency
        /// and FreqResolution are read-only.
        /// </summary>
        double AlignmentFrequency { get; set; }
        double CurrentFreq { get; }
        double StopFrequency { get; set; }
        double StartFrequency { get; set; }
        double FreqResolution { get; }
        double MinFrequency { get; }
        double MaxFrequency { get; }
        double MaxRange { get; }
        double MinRange { get; }
        string SectorId { get; }
        string TputTestTime { get; }
        string TotalTestTime { get; }
        bool IsMultipointTest { get; }

        /// <summary>
        /// List of all avaliable freaquancys 
        /// </summary>
        List<double> FrequencysList { get; }
        /// <summary>
        /// The chosen frequencies are an ObservableCollection, unlike the plain List of all
        /// frequencies. Views bound to it therefore see items as they are added or removed.
        /// </summary>
        ObservableCollection<double> ChoosenFrequencysList { get; }
        List<int> TputTestStepList { get; }
        bool IsAlignmentDataValid { get; }
        bool IsCommissionDataValid { get; }

        void InitInternalData();
        void ResetDefaults();
        void UpdateTestDuration();
        void RevertLastChanges();
        /// <summary>
        /// create a revert point to allow deny of user changes
        /// </summary>
        void CreateRevertableData();
    }
}
