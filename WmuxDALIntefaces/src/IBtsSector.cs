/*
 * Extends IBts for a sector: link and time-slot limits, the HSU connection table and categories,
 * ATPC, RADIUS, BE ratio, link quality detection, IGMP and utilization data.
 */
using System.Collections.Generic;

using Caliburn.Micro;

using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    public interface IBtsSector : IBts, ILocalDevice, IHaveAntenna, Interfaces.IRestorable
    {
        #region Properties

        /// <summary>
        /// Takes a frequency range and a list of spectrum elements and returns a single element for
        /// that range.
        /// </summary>
        ISpectrumElement CalculateMaxInterference(int minFrq, int maxFreq, List<ISpectrumElement> list);

        int MaxNumOfLinks { get; }

        int MaxNumOfTimeSlots { get; }

        IHsuConnectionTable HsuConnectionTable { get; set; }

        #endregion Properties

        #region Public methods

        /// <summary>
        /// Applies level settings with a List&lt;int&gt; of new CPEs and signals completion through
        /// a callback with no arguments, unlike the Action&lt;bool&gt; of IBtsUploadConfiguration.
        /// </summary>
        void SetLevelData(ILevelSettings levelSettings, List<int> newCpes, System.Action callback);

        IUtilizationElement UtilizationElement { get; }

        IAtpc Atpc { get; }

        IHsuCategories HsuCategories { get; set; }

        IRadius Radius { get; }

        IRadiusBase RadiusAuthenticationDotx { get; }

        int RssHoMobilityThresholdInterval { get; set; }

        IBeRatio BeRatio { get; }

        int MaxAvailableBeHsus { get; }

        ILinkQualityDetectionHbs LinkQualityDetection { get; }

        IIgmp Igmp { get; }
        #endregion Public methods
    }
}
