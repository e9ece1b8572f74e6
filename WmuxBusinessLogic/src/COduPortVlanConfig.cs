/*
 * Holds the VLAN settings of one ODU port: egress tags arrive packed as one integer and are split
 * into VLAN id and priority, and the ingress filter is converted between a '|'-separated string
 * and a list of integers.
 */
using System;
using System.Collections.Generic;
using System.Text;
using WmuxCommonCS;
using System.Linq;

namespace WmuxBusinessLogic
{
    public class COduPortVlanConfig
    {
         private const string DEFAULT_FILTER_STRING = "0|0|0|0|0|0|0|0";
         private const int MAX_NUMBER_OF_FILTERS = 8;

        public List<int> IngressFilter { get; set; }
        public GlobalConsts.eOduVlanIngressMode IngressModeConfig { get; set; }
        public GlobalConsts.eOduVlanEgressMode EgressModeConfig { get; set; }
        public int EgressTagVlanId { get; set; }
        public int EgressTagPriority { get; set; }
        public int EgressProviderTagVlanId { get; set; }
        public int EgressProviderTagPriority { get; set; }
        public string IngressFilterString { get; private set; }

        public void SetEgressTag(int egressTag)
        {
            // The last decimal digit is the priority and the rest is the VLAN id, so 1235 gives
            // priority 5 and VLAN id 123.
            EgressTagPriority = egressTag % 10;
            EgressTagVlanId = egressTag / 10;
        }

        public void SetEgressProviderTag(int egressProviderTag)
        {
            EgressProviderTagPriority = egressProviderTag % 10;
            EgressProviderTagVlanId = egressProviderTag / 10;
        }

        /// <summary>
        /// The raw string is kept even when parsing fails, and empty parts are skipped, so "5|0|"
        /// gives [5, 0]; a non-numeric part stops parsing with the earlier values kept, and a null
        /// string leaves an empty list.
        /// </summary>
        public void SetIngressFilter(string filterString)
        {
            IngressFilterString = filterString;
            try
            {
                IngressFilter = new List<int>();
                filterString.Split('|').ToList().ForEach(a =>
                {
                    if (!string.IsNullOrEmpty(a)) IngressFilter.Add(int.Parse(a));
                });
            }
            catch (Exception exe)
            {
                ErrorLogger.addToLog(exe.StackTrace, exe.Message);
            }
        }

        /// <summary>
        /// Puts the non-zero values first in their order and the zeros after, each followed by '|',
        /// so [0, 7, 0, 3] gives "7|3|0|0|"; it does not update IngressFilterString, and a null
        /// list returns the default string.
        /// </summary>
        public string CreateIngressFilterString(List<int> intList)
        {
            StringBuilder filterString = new StringBuilder();
            StringBuilder zeroes = new StringBuilder();
            try
            {
                intList.ForEach(a =>
                {
                    if (a != 0) filterString.Append(a.ToString()).Append('|');
                    else zeroes.Append(a.ToString()).Append('|');
                });
                filterString.Append(zeroes);
                return filterString.ToString();
            }
            catch (Exception exe)
            {
                ErrorLogger.addToLog(exe.StackTrace, exe.Message);
                return DEFAULT_FILTER_STRING;
            }
        }
    }
}
