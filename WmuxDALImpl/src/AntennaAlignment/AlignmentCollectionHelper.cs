/*
 * Builds and manages the ordered set of antenna scanning angles, chooses which angle to scan next
 * and picks the best angle once scans finish. The constructor creates seven aims from -60 to 60
 * degrees in steps of 20, kept in angle order, each with a scan order from the index table.
 * SetNextAimInCollection moves the IsNext marker to the lowest-ordered unscanned aim. After every
 * aim is done, SetBestElement ranks aims by weighted throughput, downlink ratio and minimum RSS.
 * It may then insert an extra aim at a corrected angle and report it through ElementAdded.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using Caliburn.Micro;
using LogoFX.Data;
using System.Collections.ObjectModel;
using WmuxCommonCS;
using WmuxDALIntefaces.AntennaAlignment;
using WmuxDALIntefaces;

namespace WmuxDALImpl.AntennaAlignment
{
    public class AlignmentCollectionHelper : Model
    {
        private const int MIN_ANGLE = -60;
        private const int DELTA = 20;
        private const int NUMBER_OF_SCANNING_ANGLES = 7;


        /// <summary>
        /// Raised after SetBestElement inserts an extra aim at a corrected angle.
        /// </summary>
        public event Action<AimingElement> ElementAdded;

        public ObservableCollection<IAimingElement> AimingElementsCollection { get; private set; }
        /// <summary>
        /// The aim currently marked next, or the best aim once SetBestElement picks one.
        /// </summary>
        public AimingElement NextElemnet { get; private set; }

        public bool FindBestRequired
        {
            // True when no aim is left Uninitialized, Aborted or ProcessStopped, so ranking can
            // start.
            get { return AimingElementsCollection.All(a => a.AimState != AimStates.Uninitialized && a.AimState != AimStates.Aborted && a.AimState != AimStates.ProcessStopped); }
        }

        /// <summary>
        /// Scan order matched to angles -60..60 by position: angle 0 is 1, then 20, 40 and 60 are 2
        /// to 4, then -20, -40 and -60 are 5 to 7.
        /// </summary>
        private readonly List<int> _indexList = new List<int> { 7, 6, 5, 1, 2, 3, 4 };

        public AlignmentCollectionHelper()
        {
            AimingElementsCollection = new ObservableCollection<IAimingElement>();
            InitAimingCollection();
        }

        private void InitAimingCollection()
        {
            for (int i = 0; i < NUMBER_OF_SCANNING_ANGLES; i++)
            {
                // i = 0..6 yields -60, -40, -20, 0, 20, 40, 60, so the collection starts sorted by
                // angle.
                var angle = MIN_ANGLE + DELTA * i;
                AimingElement element = new AimingElement(angle);
                element.Index = _indexList[i];
                AimingElementsCollection.Add(element);
            }
            SetNextAimInCollection();
        }

        public void SetNextAimInCollection()
        {
            // With no unscanned aim left, the current next marker stays as it is.
            if (!AimingElementsCollection.Any(a => a.AimState == AimStates.Uninitialized))
            {
                return;
            }
            AimingElementsCollection.OfType<AimingElement>().ForEach(a => a.IsNext = false);
            // Picks by scan order, not by position: when angles 0 and 20 are done, order 3 (40
            // degrees) comes next.
            var minIndex = AimingElementsCollection.Where(a => a.AimState == AimStates.Uninitialized).Min(a => a.Index);
            NextElemnet = AimingElementsCollection.OfType<AimingElement>().First(a => a.Index == minIndex);
            NextElemnet.IsNext = true;
        }

        internal void ClearAllAims()
        {
            AimingElementsCollection.ForEach(a => a.Restart());
            // Restart clears every IsNext, so the 0 degree aim (order 1) is set as next again
            // here.
            AimingElementsCollection.OfType<AimingElement>().First(a => a.Index == 1).IsNext = true;

            // Eight aims means SetBestElement inserted an extra one with order 8, which is removed
            // to return to the seven base angles.
            if (AimingElementsCollection.Count == (NUMBER_OF_SCANNING_ANGLES + 1))
            {
                AimingElementsCollection.Remove(AimingElementsCollection.First(a => a.Index == NUMBER_OF_SCANNING_ANGLES + 1));
            }
        }

        /// <summary>
        /// Set the "Best" element in tjhe collection.
        /// Attention: chanes may be performed on new element in collection
        /// </summary>
        /// <param name="ratio"></param>
        /// <returns>True if the new added element used as "best". In this case polling required.</returns>
        internal bool SetBestElement(int ratio)
        {
            // Clears all next markers, so the chosen best aim is the only one marked next.
            AimingElementsCollection.OfType<AimingElement>().ForEach(a => a.IsNext = false);
            
            //if all are 0 set angle -60
            if (!AimingElementsCollection.Any(a => a.FinalData.DownlinkTput > 0.0 && a.FinalData.UplinkTput > 0.0))
            {
                // When no aim has throughput in both directions, the first aim by position (lowest
                // angle) becomes best and no polling is asked for.
                var _element = (AimingElement)AimingElementsCollection[0];
                _element.IsBest = true;
                _element.IsNext = true;
                return false;
            }

            var res = CalculateBestWeightedTput(ratio);

            //If the best tput is 0, there is no sense in eleectronic algorithm
            if (res.IsNoTput)
            {
                // A best aim with zero throughput in either direction ends the method without
                // choosing a best aim.
                return false;
            }
            AlignmentDebugFileHelper.PrintElectronicAnngleData(res);
            // The debug helper supplies an angle correction; a nonzero delta means a new aim is
            // built at the corrected angle.
            var delta = AlignmentDebugFileHelper.ClculateElectronicAngleAvg(res);
            var nebAngle = res.OwnAngle + delta;

            if (nebAngle != res.OwnAngle)
            {
                // The new aim gets order 8, which ClearAllAims uses to find and remove it.
                res = new AimingElement(nebAngle) { Index = 8 };

                //Add new angle to the collection
                int nebIndex = -1;

                // Finds the last position whose angle is below the new angle, so inserting after
                // it keeps angle order: a corrected angle of 25 has -60..20 below it at positions
                // 0 to 4 and goes in at position 5.
                for (int i = 0; i < AimingElementsCollection.Count; i++)
                {
                    if (AimingElementsCollection[i].OwnAngle < nebAngle)
                    {
                        nebIndex = i;
                    }
                }

                // Index -1 results when no element is lower, so the new angle goes first.
                if (nebIndex == -1)
                {
                    AimingElementsCollection.Insert(0, res);
                }
                else
                {
                    AimingElementsCollection.Insert(nebIndex + 1, res);
                }

                if (ElementAdded != null)
                {
                    ElementAdded(res);
                }
            }

            // Whether it is newly inserted or already present, the chosen aim is marked completed,
            // best and next.
            res.AimState = AimStates.Completed;
            res.IsBest = true;
            res.IsNext = true;
            NextElemnet = res;

            return true;
        }

        /// <summary>
        /// Calculate the Weighted Tput
        /// </summary>
        /// <param name="ratio"></param>
        /// <returns></returns>
        private AimingElement CalculateBestWeightedTput(int ratio)
        {
            try
            {
                // Integer division runs before the conversion to double, so a ratio of 55 gives
                // 5.0.
                double txRatio = ratio / 10;

                // Sorts highest weighted sum first.
                var deGreaterWeighted = new Comparison<AimingElement>(
                             (x, y) =>
                             {
                                 if (x.FinalData.WeightedSum < y.FinalData.WeightedSum) return 1;
                                 if (x.FinalData.WeightedSum > y.FinalData.WeightedSum) return -1;
                                 return 0;
                             });

                // Sorts highest minimum RSS first.
                var deGreaterMinRss = new Comparison<AimingElement>(
                     (x, y) =>
                     {
                         if (x.FinalData.MinRss < y.FinalData.MinRss) return 1;
                         if (x.FinalData.MinRss > y.FinalData.MinRss) return -1;
                         return 0;
                     });

                //set transmit ratio of the best download rate
                AimingElementsCollection.OfType<AimingElement>().ForEach(a => a.FinalData.CurrentTxRatio = txRatio);

                AlignmentDebugFileHelper.PrintBestCalculationData(AimingElementsCollection);
                //Leave only tput grather than 0
                var cleanCollection = AimingElementsCollection.OfType<AimingElement>().Where(a => a.FinalData.SumTput > 0.0).ToList();

                if (cleanCollection.Count == 1)
                {
                    return cleanCollection[0];
                }

                cleanCollection.Sort(deGreaterWeighted);

                AlignmentDebugFileHelper.PrintWeightedCalculationData(cleanCollection);

                var max = cleanCollection[0];

                double weightedMax = max.FinalData.WeightedSum;
                // Accepted downlink-ratio window around the transmit ratio: with txRatio 5 it is
                // -0.05 to 0.15, both ends excluded.
                double ratioMin = (txRatio - 10) / 100;
                double ratioMax = (txRatio + 10) / 100;

                int range = AlignmentRegistryReader.GetAlignmentAverageRange();

                // Candidates must be in the ratio window and also within range percent of the top
                // weighted sum: range 10 and a top of 200 require more than 180.
                var maxRatioCollection = cleanCollection.Where(a => a.FinalData.DownLinkRatio > ratioMin && a.FinalData.DownLinkRatio < ratioMax && a.FinalData.WeightedSum > (weightedMax * (1 - (range / 100.0)))).ToList();

                if (!maxRatioCollection.Any())
                {
                    return max;
                }

                AlignmentDebugFileHelper.PrintRatioCalculationData(maxRatioCollection);

                if (maxRatioCollection.Count == 1)
                {
                    // A lone candidate replaces the top aim only if it holds more than 90 percent
                    // of the top weighted sum.
                    return (maxRatioCollection[0].FinalData.WeightedSum) > (weightedMax * 0.9) ? maxRatioCollection[0] : max;
                }

                // Among several candidates, the one with the strongest minimum RSS wins.
                maxRatioCollection.Sort(deGreaterMinRss);

                AlignmentDebugFileHelper.PrintSortByRssCalculationData(maxRatioCollection);

                return maxRatioCollection[0];
            }
            catch (Exception ex)
            {
                // Any failure, including indexing an empty filtered list, is logged and gives
                // null.
                ErrorLogger.AddToLog(ex.StackTrace, ex.Message);
                return null;
            }
        }
    }
}
