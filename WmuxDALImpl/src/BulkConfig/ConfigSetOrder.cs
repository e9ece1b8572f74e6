/*
 * Holds one pending bulk-configuration set: the target MIB name, raw parameter strings keyed by
 * name, the format used to join them, and status fields that raise change notifications. SetValue
 * builds the value to send from those parameters. It prefers a pre-generated value that validation
 * code in the same assembly can inject through the internal GeneratedSetValue. Validation reads
 * SetValue as a string and writes back IsValid, ErrorDescription and OrderStatus.
 */
using LogoFX.Data;
using System;
using System.Collections.Generic;
using System.Linq;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxCommonCS;

namespace WmuxDALImpl.BulkConfig
{
    public class ConfigSetOrder : Model, IConfigSetOrder
    {
        private bool _isValid;
        private string _errorDescription;

        private string _orderStatus;

        public Type SetType { get; set; }
        public bool IsMultiSet { get; set; }
        public string MibName { get; set; }
        public Dictionary<string, string> ParamsToSet { get; set; }
        public string SetFormat { get; set; }
        public bool IsForceDisconnection { get; set; }

        public int NumberOfElements { get; set; }

        public WmuxDALIntefaces.Interfaces.SetPrioritys SetPriority { get; set; }

        /// <summary>
        /// Rebuilt from ParamsToSet on every read, with no caching. One parameter is converted to
        /// SetType, two to four are joined through SetFormat, and any other count after padding is
        /// logged and yields an empty string.
        /// </summary>
        public object SetValue
        {
            get
            {
                // This will happen when set was already set and processed. 
                // Basically this in the case of Channel allowability
                if (!string.IsNullOrEmpty(GeneratedSetValue))
                {
                    return GeneratedSetValue;
                }

                // With no parameters the result is an empty string rather than null, so ToString
                // on it still works.
                if (ParamsToSet.Count == 0)
                {
                    return string.Empty;
                }

                // Set is single item
                if (ParamsToSet.Count == 1)
                {
                    // A lone value goes through ConvertToRelevantType, so it can come back as an
                    // int or double instead of a string, and SetFormat is not applied.
                    return ConvertToRelevantType(ParamsToSet.Values.First());
                }


                var elements = ParamsToSet.Values.ToList();
                // Short lists are padded with empty strings up to NumberOfElements. Example:
                // parameters "1" and "2", NumberOfElements 3 and SetFormat "{0}|{1}|{2}" give
                // "1|2|".
                if ((NumberOfElements > 0) && (elements.Count < NumberOfElements))
                {
                    for (int i = elements.Count; i < NumberOfElements; i++)
                    {
                        elements.Add(string.Empty);
                    }
                }

                if (elements.Count == 2)
                {
                    return string.Format(SetFormat, elements[0], elements[1]);
                }

                if (elements.Count == 3)
                {
                    return string.Format(SetFormat, elements[0], elements[1], elements[2]);
                }

                if (elements.Count == 4)
                {
                    return string.Format(SetFormat, elements[0], elements[1], elements[2], elements[3]);
                }

                // Only more than four elements, counted after padding, reach this line. The
                // message reports the unpadded ParamsToSet count.
                ErrorLogger.AddToLog(string.Format("Error: Unexpected number of parameters ({0}) for {1}", ParamsToSet.Count, MibName));

                return string.Empty;
            }
        }

        /// <summary>
        /// Used for laying set that need generation. 
        /// For example channel bitmap generation (which requires frequency only)
        /// </summary>
        internal string GeneratedSetValue { get; set; }

        private object ConvertToRelevantType(string val)
        {
            if (SetType.Name.Equals(typeof(int).Name))
            {
                return Convert.ToInt32(val);
            }

            if (SetType.Name.Equals(typeof(double).Name))
            {
                return Convert.ToDouble(val);
            }

            return val;
        }

        /// <summary>
        /// Orders start valid with an empty parameter map. Validation recomputes IsValid only for
        /// orders whose MIB has rules, so others keep true.
        /// </summary>
        public ConfigSetOrder()
        {
            ParamsToSet = new Dictionary<string, string>();
            IsValid = true;
        }

        /// <summary>
        /// OrderStatus, ErrorDescription and IsValid raise change notifications through the Model
        /// base, so bound views update when validation writes them.
        /// </summary>
        public string OrderStatus
        {
            get { return _orderStatus; }
            set
            {
                _orderStatus = value;
                NotifyOfPropertyChange(() => OrderStatus);
            }
        }

        public string OrderName { get; set; }

        public int Index { get; set; }

        public string ErrorDescription
        {
            get { return _errorDescription; }
            set
            {
                _errorDescription = value;
                NotifyOfPropertyChange(() => ErrorDescription);
            }
        }

        public bool IsValid
        {
            get { return _isValid; }
            set
            {
                _isValid = value;
                NotifyOfPropertyChange(() => IsValid);
            }
        }

        public string Clear { get; set; }

        public bool IsSetToHbs { get; set; }
        public string ValuePresentation { get; set; }
    }
}
