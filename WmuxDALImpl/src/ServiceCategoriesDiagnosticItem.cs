/*
 * Produces the service-categories section of a diagnostic report for a BTS. CollectDataFromDevices
 * resets the item's state and looks only at the first device in the shared DesiredCpesList. For
 * anything but a BTS it finishes at once; otherwise it issues an asynchronous HsuCategoriesInfo
 * request. The reply callback writes the section header, then either records an error or writes
 * one row per category followed by its uplink and downlink QoS tables, saves the text and sends
 * the finish report.
 */
using WmuxCommonCS;
using LogoFX.Async;
using WmuxDALIntefaces;
using System.Text;
using System;

namespace WmuxDALImpl
{
    class ServiceCategoriesDiagnosticItem : DiagnosticItemBase
    {
        private const string HEADER_ID = "Id";
        private const string HEADER_NAME = "Name";
        private const string HEADER_UL_RESOURCES = "Uplink Resources";
        private const string HEADER_DL_RESOURCES = "Downlink Resources";
        private const string HEADER_UL_MIR = "Uplink MIR [Kbps]";
        private const string HEADER_DL_MIR = "Downlink MIR [Kbps]";
        private const string HEADER_RESOURCE_TYPE = "Resource Type";
        private IHsuCategories _hsuCategories;

        public ServiceCategoriesDiagnosticItem()
            : base (GlobalResource.ServiceCategoriesTitle)
        {
        }
        
        /// <summary>
        /// Each run resets the counter, error text and status, so a reused item carries nothing
        /// over. OperationStatus stays false unless data is written successfully.
        /// </summary>
        public override void CollectDataFromDevices(ResultCallback<bool> resultCallback)
        {
            _reportCallback = resultCallback;
            _deviceCounter = 0;
            _isCollectDataFinished = false;
            ErrorString = string.Empty;
            OperationStatus = false;
            // Only entry 0 is examined; with the point-to-point manager, that is the local device
            // when the local device is a BTS.
            var device = DiagnosticManagerBase.DesiredCpesList[0].Device;
            
            if (device is IBts)
            {
                CollectSiteInformation(device);
                return;
            }

            // A first device that is not a BTS finishes with OperationStatus false and no error
            // text.
            SendFinishReport(_reportCallback);
        }

        private void CollectSiteInformation(IDevice device)
        {

            // The header is created for every reply, before the result is checked.
            device.GetDataRequest(BLConsts.eMPBLInterrupts.enMPBLActive_HsuCategoriesInfo,
                                                          r =>{ CreateDiagnosticItemHeader();

                                                                // A null reply and any reported error are both
                                                                // recorded as a timeout, and the finish report is
                                                                // still sent.
                                                                if (r == null || r.Error != null)
                                                                {
                                                                    ErrorString += " - Timeout; ";
                                                                    SendFinishReport(_reportCallback);
                                                                }
                                                                else if (!(r.Responce.DataObject is IHsuCategories))
                                                                {
                                                                    ErrorString += " - Wrong Data; ";
                                                                    SendFinishReport(_reportCallback);
                                                                }
                                                                else
                                                                {
                                                                    _hsuCategories = r.Responce.DataObject as IHsuCategories;

                                                                    // With zero categories nothing is analysed or
                                                                    // written and OperationStatus stays false; only the
                                                                    // finish report is sent.
                                                                    if (_hsuCategories.ServiceCategories.Count > 0)
                                                                    {
                                                                        AnalizeReceavedData(device);
                                                                        OperationStatus = WriteDataToFile();
                                                                    }
                                                                    SendFinishReport(_reportCallback);
                                                                }
                                                            });
        }

        private void AnalizeReceavedData(IDevice device)
        {
            var categoryHeaderStr = new StringBuilder();

            // The header and the rows must keep the same column order. The resource-type column is
            // added to both only for Gen4 devices, so the two checks must stay in step. Every
            // cell, the last included, is followed by the delimiter.
            categoryHeaderStr.Append(HEADER_ID).Append(m_delimeter)
                .Append(HEADER_NAME).Append(m_delimeter)
                .Append(HEADER_UL_RESOURCES).Append(m_delimeter)
                .Append(HEADER_DL_RESOURCES).Append(m_delimeter);
            if (device.Support.Gen4Supported)
            {
                categoryHeaderStr.Append(HEADER_RESOURCE_TYPE).Append(m_delimeter);
            }
            categoryHeaderStr.Append(HEADER_UL_MIR).Append(m_delimeter)
                .Append(HEADER_DL_MIR).Append(m_delimeter);

            AddLine(categoryHeaderStr.ToString(), string.Empty);
            
            foreach (var category in _hsuCategories.ServiceCategories)
            {
                m_mainStringBuilder.Append(category.CategoryId).Append(m_delimeter);
                m_mainStringBuilder.Append(category.CategoryName).Append(m_delimeter);
                m_mainStringBuilder.Append(category.CategoryUlResources).Append(m_delimeter);
                m_mainStringBuilder.Append(category.CategoryDlResources).Append(m_delimeter);
                if (device.Support.Gen4Supported)
                {
                    m_mainStringBuilder.Append(category.HsuResourceType).Append(m_delimeter);
                }
                m_mainStringBuilder.Append(category.CategoryUlMir).Append(m_delimeter);
                // The category row ends with a newline, its QoS tables follow, and a blank line
                // separates it from the next category.
                m_mainStringBuilder.Append(category.CategoryDlMir).Append(m_delimeter).Append(Environment.NewLine);

                AddQosData(category);

                m_mainStringBuilder.Append(Environment.NewLine);
            }
        }

        /// <summary>
        /// Writes an uplink and a downlink table with one line per queue. Unlike the comma lists
        /// written to the device, strict appears as True or False, and MIR appears as its own text
        /// without an int cast.
        /// </summary>
        private void AddQosData(IServiceCategory category)
        {
            AddLine("QoS configuration:", string.Empty);

            AddLine("\tQoS Up Data:", string.Empty);
            AddLine("\tQueue" + m_delimeter + "StrictQoS" + m_delimeter + "Weight [%]" + m_delimeter + "MIR [Kbps]" + m_delimeter + "Configurable TTL [ms]", string.Empty);
            category.CategoryQosUl.ForEach(delegate(IQosMpData qos)
                                           {
                                               AddLine("\t" + qos.QueueName + m_delimeter + qos.IsStrict.ToString() + m_delimeter +
                                                       qos.Weight + m_delimeter + qos.Mir + m_delimeter + qos.Ttl + m_delimeter, string.Empty);
                                           });

            AddLine("\tQoS Down Data:", string.Empty);
            AddLine("\tQueue" + m_delimeter + "StrictQoS" + m_delimeter + "Weight [%]" + m_delimeter + "MIR [Kbps]" + m_delimeter + "Configurable TTL [ms]", string.Empty);
            category.CategoryQosDl.ForEach(delegate(IQosMpData qos)
            {
                AddLine("\t" + qos.QueueName + m_delimeter + qos.IsStrict.ToString() + m_delimeter +
                        qos.Weight + m_delimeter + qos.Mir + m_delimeter + qos.Ttl + m_delimeter, string.Empty);
            });
            
        }

    }
}
