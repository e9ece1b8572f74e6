using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.Linq;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;
using MD = WmuxDALIntefaces.MibAttributes;
using GR = WmuxCommonCS.GlobalResource;

namespace WmuxDALImpl
{
	public abstract partial class BtsCommon : CMpDeviceBase, IBts
	{
		#region Methods

		protected override void UpdateAntennaParameters()
		{
			base.UpdateAntennaParameters();

			//Update the antenna parameters relevant only for BTS
			int antennaType;
			// The GPS antenna type is read only from index 0. When it is absent, the type falls
			// back to NoGpsMounted.
			if (TryExtractIntVal(Results, MD.GpsAntennaType + "0", out antennaType))
			{
				m_antenna.GpsAntennaType = (GlobalConsts.GpsAntennaTypes)antennaType;
			}
			else
			{
				//If an old CBTS, by default - there is an built-in GPS receiver
				m_antenna.GpsAntennaType = GlobalConsts.GpsAntennaTypes.NoGpsMounted;
			}

			// EIRP runs after the base antenna update and the GPS step, because it reads the gain,
			// feeder loss, band and power fields those steps fill in.
			UpdateEirpValue();
		}

		private void UpdateEirpValue()
		{
			try
			{
				// The EIRP cap applies only to a Cbts with more than 4 links whose band id starts
				// with 5801 or equals 510102 or 500101. Every other device keeps its MaxTxPower.
				bool isSelectableMaxPower = _mibDeviceType ==
				                            MibDeviceTypes.Cbts && _maxNumOfLinks > 4 &&
				                            (m_antenna.FrequencyBandId.ToString().StartsWith("5801") ||
				                             m_antenna.FrequencyBandId.ToString() == "510102" ||
				                             m_antenna.FrequencyBandId.ToString() == "500101");

				// AntennaGain and FeederLoss are in tenths of a dB. The capped case uses the
				// desired power, and every other case uses the current power.
				double currentTxPower = (isSelectableMaxPower ? m_antenna.DesiredTxPower : Antenna.CurrentTxPower) +
				                        Convert.ToDouble(m_antenna.AntennaGain / 10.0 - m_antenna.FeederLoss / 10.0);
				double TX = GlobalMethods.GetTxCoefficient(Antenna.AntennaType);
				double calcPower = Math.Round(currentTxPower + TX, 1);

				//Restrict EIRP for >36
				if (isSelectableMaxPower && calcPower > 36.0)
				{
					// This is the highest transmit power that keeps EIRP at 36. For example, gain
					// 160, loss 20 and coefficient 0 give 36 + 2 - 16 - 0 = 22. The result is
					// rounded down to a whole number, so EIRP never goes above 36.
					var max = Convert
						.ToInt32(Math.Floor(Math.Round(36.0 + m_antenna.FeederLoss / 10.0 -
						         Convert.ToDouble(m_antenna.AntennaGain / 10.0) - TX, 1)));
					m_antenna.MaxTxPower = max;
				}
                
			}
			catch (Exception ex)
			{
				// Failures are only logged, so MaxTxPower keeps its previous value.
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
		}

		protected void UpdateSectorSupportedCbw()
		{
			//Update CBW list - only for BTS !!
			if (Results.ContainsKey(MD.SectorSupportedCbws + "0"))
			{
				var commonCbwList = new List<IChannelBandwith>();
				var sectorSupportedCbwBitMask = Results[MD.SectorSupportedCbws + "0"].Value;

			    if (!string.IsNullOrEmpty(sectorSupportedCbwBitMask))
			    {
				    var supportedCbwBitsMask =
					    sectorSupportedCbwBitMask.ToList();
				    //The list was always in the right order
				    for (var i = 0; i < supportedCbwBitsMask.Count; i++)
				    {
					    // Character i of the mask maps to CbwIndex i + 1, so '1' at position 0
					    // means CbwIndex 1. A set bit with no matching entry in CbwList is
					    // skipped.
					    var cbwIndex = i + 1;
					    if (supportedCbwBitsMask[i].Equals('1') &&
					        m_channelMngr.CbwList.Any(a => a.CbwIndex == cbwIndex))
					    {
						    commonCbwList.Add(
							    m_channelMngr.CbwList.First(a => a.CbwIndex == cbwIndex));
					    }
				    }
				    // The common list is kept in ascending order of CbwValue, whatever order the
				    // mask bits were in.
				    commonCbwList.Sort(
					    (cbw1, cbw2) => cbw1.CbwValue.CompareTo(cbw2.CbwValue));
				    //Sort the list according to the PREF_Frequency resolution algorithm
				    if (m_productObj.IsHighResolution)
				    {
					    (m_channelMngr as ChannelManagerBtsHR).CommonCbwList = commonCbwList;
				    }
				    else
				    {
					    (m_channelMngr as ChannelManagerBts).CommonCbwList = commonCbwList;
				    }
			    }
			}
		}

		/// <summary>
		/// Update values for both High Resolution and old resolution
		/// </summary>
		protected void UpdateMinMaxFreqResolution()
		{
			int freq;
			// Each frequency value is updated only when present and parsed, so a missing one keeps
			// its last value.
			if (TryExtractIntVal(Results, MD.MinFrequency + "0", out freq))
			{
				m_channelMngr.MinFrequency = freq;
			}
			if (TryExtractIntVal(Results, MD.MaxFrequency + "0", out freq))
			{
				m_channelMngr.MaxFrequency = freq;
			}
			if (TryExtractIntVal(Results, MD.FrequencyResolution + "0", out freq))
			{
				m_channelMngr.Resolution = freq;
			}
		}

		protected override void UpdateConfigurationMonitorValues()
		{
			base.UpdateConfigurationMonitorValues();

			// The date and HSS data are read only when the HssMonitorInfo stage has
			// RealTimeAndDate activated. HssCurrentState must also be activated for the HSS data.
			if (_queries[GlobalConsts.eQueryStages.HssMonitorInfo][MD.RealTimeAndDate].Activated)
			{
				if (Results.ContainsKey(MD.RealTimeAndDate + "0"))
				{
					//Update the Real date on the BTS
					byte[] octetStream = Results[MD.RealTimeAndDate + "0"].ValueBytes;
					// An empty octet stream leaves the previous real date in place.
					if (octetStream != null && octetStream.Length > 0)
					{
						m_dateTime.RealDateTime = GlobalMethods.ConvertOctetToDate(octetStream);
					}
				}

				string key = MD.HssCurrentState + "0";
				if (Results.ContainsKey(key) &&
				    _queries[GlobalConsts.eQueryStages.HssMonitorInfo][MD.HssCurrentState].Activated)
				{
					//Update the HSS parameters
					UpdateHssMonitorData();
				}
			}
		}

		protected void UpdateHssMonitorData()
		{
			int val;
			string strVal;
			var hssMonitorData = new SHssMonitorData();
			if (TryExtractIntVal(Results, MD.HssCurrentState + "0", out val))
			{
				hssMonitorData.CurrentState = val;
			}
			if (TryExtractIntVal(Results, MD.HssSyncStatus + "0", out val))
			{
				hssMonitorData.SyncStatus = val;
			}
			if (TryExtractIntVal(Results, MD.HssPulseStatus + "0", out val))
			{
				hssMonitorData.PulsesStatus = val;
			}
			if (TryExtractIntVal(Results, MD.HssSyncStatusEthernet + "0", out val))
			{
				hssMonitorData.SyncStatusEth = val;
			}
			if (TryExtractStringVal(Results, MD.HssHsmIpAddress + "0", out strVal))
			{
				hssMonitorData.HsmIpAddress = strVal;
			}
			if (TryExtractStringVal(Results, MD.HssHsmIpv6Address + "0", out strVal))
			{
				hssMonitorData.HsmIpv6Address = strVal;
			}
			if (TryExtractIntVal(Results, MD.HssDelayToHsm + "0", out val))
			{
				hssMonitorData.DelayToHsm = val;
			}
			if (TryExtractIntVal(Results, MD.HssAcquisitionSeconds + "0", out val))
			{
				hssMonitorData.AcquisitionSeconds = val;
			}

			// Fields absent from Results stay at their SHssMonitorData defaults before being
			// passed on.
			m_hssData.UpdateHssMonitorData(hssMonitorData);
		}

		protected override void UpdateCheckUpdatesData()
		{
			base.UpdateCheckUpdatesData();

			//Add the BTS to the list of models to update
			m_updatesModels.Add(this);
		}

		protected override void ActivateCommonChannelsAttributes()
		{
			var mibAttributes = new List<string>
			{
				MD.DFSState
			};
			_queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.FrequencyInfo, mibAttributes, true);

			mibAttributes = new List<string>
			{
				MD.ChannelAdminState
			};
			_queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.ChannelAdminState, mibAttributes, true);

			mibAttributes = new List<string>
			{
				MD.NumberOfChannels, MD.ChannelDefaultFreq, MD.ChannelAllowabilityStr
			};
			_queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.ChannelInfo, mibAttributes, true);

			// ChannelInfo2 is activated with the same three attributes as ChannelInfo.
			_queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.ChannelInfo2,
				mibAttributes, true);
		}

		protected void UpdateQosCpeConfiguration(int index)
		{
			try
			{
				string strValue;
				int intValue, qosMode;
				// With no QosMode value, the mode is treated as Disabled, and the CPE QoS data and
				// event are not updated.
				var mode = GlobalConsts.eQoSMode.Disabled;
				if (TryExtractIntVal(Results, MD.QosMode + "0", out intValue))
				{
					mode = (GlobalConsts.eQoSMode) intValue;
				}
				//No need to update the configuration data
				if (mode == GlobalConsts.eQoSMode.Disabled)
				{
					return;
				}

				string[] qos_priorities = null, qos_mir = null, qos_down_mir = null, qos_weight = null, qos_down_weights = null, qos_down_ttl_ms = null, qos_up_ttl_ms = null, qos_down_strict = null, qos_up_strict = null;
				// Queue priorities are sector-wide, from index 0. VLAN mode reads the VLAN list,
				// and every other enabled mode reads the DiffServ list.
				if (mode == GlobalConsts.eQoSMode.VLAN)
				{
					if (TryExtractStringVal(Results, MD.QosVlanPriorities + "0", out strValue))
					{
						qos_priorities = strValue.Split(new[] {','},
							StringSplitOptions.RemoveEmptyEntries);
					}
				}
				else
				{
					if (TryExtractStringVal(Results, MD.QosDiffServPriorities + "0",
						out strValue))
					{
						qos_priorities = strValue.Split(new[] {','},
							StringSplitOptions.RemoveEmptyEntries);
					}
				}

				if (TryExtractIntVal(Results, MD.QosCpeAdminState + index, out intValue))
				{
					_qosCpeData.Mode = (GlobalConsts.eAdminState) intValue;
				}
				if (TryExtractIntVal(Results, MD.QoSConfVoIPSupport + index, out intValue))
				{
					// A value of 2 means VoIP is on, and any other value means off.
					_qosCpeData.VoIpState = intValue == 2;
				}
				if (TryExtractStringVal(Results,
					MD.QosUpMir + index, out strValue))
				{
					qos_mir = strValue.Split(new[] {','},
						StringSplitOptions.RemoveEmptyEntries);
				}
				if (TryExtractStringVal(Results, MD.QosDownMir + index, out strValue))
				{
					qos_down_mir = strValue.Split(new[] {','},
						StringSplitOptions.RemoveEmptyEntries);
				}
				if (TryExtractStringVal(Results,
					MD.QosUpWeight + index, out strValue))
				{
					qos_weight = strValue.Split(new[] {','},
						StringSplitOptions.RemoveEmptyEntries);
				}
				if (TryExtractStringVal(Results, MD.QosDownWeight + index, out strValue))
				{
					qos_down_weights = strValue.Split(new[] {','},
						StringSplitOptions.RemoveEmptyEntries);
				}
				if (TryExtractStringVal(Results,
					MD.QoSDownTtlMs + index, out strValue))
				{
					qos_down_ttl_ms = strValue.Split(new[] {','},
						StringSplitOptions.RemoveEmptyEntries);
				}
				if (TryExtractStringVal(Results, MD.QoSUpTtlMs + index, out strValue))
				{
					qos_up_ttl_ms = strValue.Split(new[] {','},
						StringSplitOptions.RemoveEmptyEntries);
				}
				if (TryExtractStringVal(Results,
					MD.QoSDownStrict + index, out strValue))
				{
					qos_down_strict = strValue.Split(new[] { ',' },
						StringSplitOptions.RemoveEmptyEntries);
				}
				if (TryExtractStringVal(Results, MD.QoSUpStrict + index, out strValue))
				{
					qos_up_strict = strValue.Split(new[] { ',' },
						StringSplitOptions.RemoveEmptyEntries);
				}

				// The number of queues comes from the priority list. The MIR and weight lists must
				// be at least as long. If they are shorter or missing, the exception is logged
				// after both queue lists were cleared, so the lists end up partly filled and no
				// event is raised.
				if (qos_priorities != null)
				{
					_qosCpeData.QosUpData.Clear();
					_qosCpeData.QosDownData.Clear();
					for (int i = 0; i < qos_priorities.Length; i++)
					{
						// A priority of "-1" marks the queue as disabled. The entry index is also
						// the queue type and the index into QueueNames.
						var upQosEntry = new QosMpData
						{
							Id = i,
							IsEnabled = qos_priorities[i] != "-1",
							QueueType = (GlobalConsts.eQoSQueues) i,
							QueueName = QosMpData.QueueNames[i],
							Mir = double.Parse(qos_mir[i]),
							Weight = int.Parse(qos_weight[i]),
							//Temp solution
							//For older CBTS (13.7.*), we don't get TTLs at all and don't get strict flags at all.
							Ttl = qos_up_ttl_ms != null ? int.Parse(qos_up_ttl_ms[i]) : 0,
							IsStrict = qos_up_strict != null && qos_up_strict[i] == "1"
						};

						var downQosEntry = new QosMpData
						{
							Id = i,
							IsEnabled = qos_priorities[i] != "-1",
							QueueType = (GlobalConsts.eQoSQueues) i,
							QueueName = QosMpData.QueueNames[i],
							Mir = double.Parse(qos_down_mir[i]),
							Weight = int.Parse(qos_down_weights[i]),
							//Temp solution
							//For older CBTS (13.7.*), we don't get TTLs at all and don't get strict flags at all.
							Ttl = qos_down_ttl_ms != null ? int.Parse(qos_down_ttl_ms[i]) : 0,
							IsStrict = qos_down_strict != null && qos_down_strict[i] == "1"
						};

						_qosCpeData.QosUpData.Add(upQosEntry);
						_qosCpeData.QosDownData.Add(downQosEntry);
					}
				}

				//These MIBs might not be supported by the UI
				if (TryExtractIntVal(Results, MD.QosMaxRtQueueWeight + "0",
					out qosMode))
				{
					_qosCpeData.MaximumRtQueueWeight = qosMode;
				}

				//QoS CPE measurements
				if (TryExtractIntVal(Results, MD.MirUpLink + index, out intValue))
				{
					_qosCpeData.GeneralUpMir = intValue;
				}
				if (TryExtractIntVal(Results, MD.MirDownLink + index,
					out intValue))
				{
					_qosCpeData.GeneralDownMir = intValue;
				}
				if (BtsDataUpdated != null)
				{
					// Subscribers receive a clone, so later changes to _qosCpeData do not reach
					// them.
					BtsDataUpdated(
						this,
						new BtsDataUpdatedEventArgs(GlobalConsts.eQueryStages.CpeQosConfigurationValues,
							_qosCpeData.Clone(), index));
				}
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
		}

		protected override void UpdatePreSpectrumViewData()
		{
			base.UpdatePreSpectrumViewData();

			var allowableChannelsStr = string.Empty;

			if (Results.ContainsKey(MD.ChannelAllowabilityStr + "0"))
			{
				var availableChannelsStr = Results[MD.ChannelAllowabilityStr + "0"].Value;
				if (!string.IsNullOrEmpty(availableChannelsStr))
				{
					allowableChannelsStr = availableChannelsStr;
				}
			}

			//Get the latest Minimum and Maximum Frequency
			int freq;
			// These values are parsed directly, so unparsable values leave the previous limits
			// untouched.
			if (Results.ContainsKey(MD.MinFrequency + "0") &&
			    int.TryParse(Results[MD.MinFrequency + "0"].Value, out freq))
			{
				m_channelMngr.MinFrequency = freq;
			}
			if (Results.ContainsKey(MD.MaxFrequency + "0") &&
			    int.TryParse(Results[MD.MaxFrequency + "0"].Value, out freq))
			{
				m_channelMngr.MaxFrequency = freq;
			}

			// RSS data is reset before the antennas take the current CBW and frequency.
			UpdateSpectrumRssData();

			//Set the Frequency Data
			_spectrumElement.AntenaA.CBW = ChannelManager.ChannelBW;
			_spectrumElement.AntenaB.CBW = ChannelManager.ChannelBW;
			_spectrumElement.AntenaA.WorkingFrequency = ChannelManager.Frequency;
			_spectrumElement.AntenaB.WorkingFrequency = ChannelManager.Frequency;
			_spectrumElement.AntenaA.Title = GR.frmSpectrumViewTxt_mnuAntennaA;
			_spectrumElement.AntenaB.Title = GR.frmSpectrumViewTxt_mnuAntennaB;

			//Resolution changes
			_spectrumElement.AllowableChannelsString = m_productObj.IsHighResolution
				? string.Empty
				: allowableChannelsStr;
			// ACS is applied only after antenna A has channels to mark.
			if (_spectrumElement.AntenaA.Channels.Count > 0 &&
			    !string.IsNullOrEmpty(_spectrumElement.AllowableChannelsString))
			{
				//Update the ACS indication for both antennas A and B
				UpdateSpectrumAcsValues();
			}
		}

		protected virtual void UpdateSpectrumRssData()
		{
			//Reset RSS Height
			_spectrumElement.AntenaA.CBWHeight = -100.0;
			_spectrumElement.AntenaB.CBWHeight = -100.0;
		}

		protected override void UpdateSpectrumViewData()
		{
			base.UpdateSpectrumViewData();
			if (!string.IsNullOrEmpty(_spectrumElement.AllowableChannelsString))
			{
				UpdateSpectrumAcsValues();
			}

		}

		private void UpdateSpectrumAcsValues()
		{
			//Update the ACS indication for both antennas A and B
			//This algorithm should be the same algorithm used by Build Manager to create MIF files

			//Do not update ACS, if we don't get an approperiate MIB for Frequency
			if (ChannelManager.MinFrequency == 0 ||
			    ChannelManager.MaxFrequency == 0)
			{
				return;
			}

			//Add the frequencies to the dictionary according to string length
			var acsDic = new Dictionary<int, bool>();
			try
			{
				int allowableChannelCount = 0;
				//The allowable channel loop should be 5MHz step
				for (int i = (int) ChannelManager.MinFrequency;
				     i <= (int) ChannelManager.MaxFrequency;
				     i += 5)
				{
					if (_spectrumElement.AllowableChannelsString.Length >
					    allowableChannelCount)
					{
						acsDic.Add(i, (_spectrumElement.AllowableChannelsString[allowableChannelCount]
							.Equals('1')));
					}
					allowableChannelCount++;
				}

				//Update the Spectrum Channels according to the ACS dictionary
				foreach (int freq in acsDic.Keys)
				{
					// Only frequencies that exist on an antenna are marked, and the first matching
					// channel takes the flag.
					if (_spectrumElement.AntenaA.Channels.Any(a => a.Frequency == freq))
					{
						_spectrumElement.AntenaA.Channels.First(a => a.Frequency == freq).IsAcs
							= acsDic[freq];
					}
					if (_spectrumElement.AntenaB.Channels.Any(a => a.Frequency == freq))
					{
						_spectrumElement.AntenaB.Channels.First(a => a.Frequency == freq).IsAcs
							= acsDic[freq];
					}
				}
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
			finally
			{
				//Update spectrum
				_spectrumElement.Updated = true;
			}
		}

		protected override void InitSpectrumElement()
		{
			_spectrumElement = new SpectrumElement
			{
				Title = Name ?? "NoName",
				UniqueName = Product.SerialNumber ?? "0",
				DualMode =
					!(Antenna.AntennaType == GlobalConsts.eAntennaType.Single)
			};
		}

		protected override void UpdateSpectrumElement()
		{
			_spectrumElement.Title = Name ?? "NoName";
			_spectrumElement.DualMode =
				!(Antenna.AntennaType == GlobalConsts.eAntennaType.Single);
		}

		protected override void UpdateGeoInformationData()
		{
			int value;
			if (TryExtractIntVal(Results, MD.HbsAzimuth + "0", out value))
			{
				((BtsGeoInformation) _geoInformation).Azimuth = value;
			}
			if (TryExtractIntVal(Results, MD.HbsBeamwidth + "0", out value))
			{
				((BtsGeoInformation) _geoInformation).CenteralAngle = value;
			}
			else
			{
				((BtsGeoInformation) _geoInformation).CenteralAngle =
					BTS_DEFAULT_CENTERAL_ANGLE;
			}

			string strValue;
			if (TryExtractStringVal(Results, MD.GeoLocation + "0", out strValue))
			{
				// GeoLocation is "latitude,longitude". Each part is applied only if it parses, and
				// the device and base positions are set together.
				var tempArr = strValue.Split(new[] {','},
					StringSplitOptions.RemoveEmptyEntries);
				double tempVal;
				if (tempArr.Length > 0)
				{
					if (double.TryParse(tempArr[0], NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out tempVal))
					{
						_geoInformation.DeviceLatitude = tempVal;
						_geoInformation.BaseLatitude = tempVal;
					}
					if (tempArr.Length > 1 && double.TryParse(tempArr[1], NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out tempVal))
					{
						_geoInformation.DeviceLongitude = tempVal;
						_geoInformation.BaseLongitude = tempVal;
					}
				}
			}
		}

		protected override void UpdateComboBandsList()
		{
			base.UpdateComboBandsList();
			if (Support.Link32Supported)
			{

				//Traverse the available bands
				var bandsCount = m_comboBands.Count;
				for (int bandIndex = 0; bandIndex < bandsCount; bandIndex++)
				{
					//The bands can be only from CBand type
					var band = m_comboBands[bandIndex] as CBand;
					// With Link32, bands set to UI mode are left as they are. Every other band is
					// AutomaticWithIP only when ComboBandDfsOn is 1, and Automatic otherwise.
					if (band != null && band.SwitchOperation != BLConsts.eComboSwitchOperations.UI)
					{
						int intValue;
						if (TryExtractIntVal(Results, MD.ComboBandDfsOn + band.Index, out intValue) &&
						    intValue == 1)
						{
							band.SwitchOperation = BLConsts.eComboSwitchOperations.AutomaticWithIP;
						}
						else
						{
							band.SwitchOperation = BLConsts.eComboSwitchOperations.Automatic;
						}
					}
				}
			}
			else
			{
				//Traverse the available bands
				var bandsCount = m_comboBands.Count;
				for (int bandIndex = 0; bandIndex < bandsCount; bandIndex++)
				{
					//The bands one be only from CBand type
					var band = m_comboBands[bandIndex] as CBand;
					int intValue;
					if (band != null && TryExtractIntVal(Results, MD.ComboBandInstallAllowed + band.Index, out intValue))
					{
						// Without Link32, the install-allowed value is cast straight to the switch
						// operation. Bands without a value keep their old setting.
						band.SwitchOperation = (BLConsts.eComboSwitchOperations) intValue;
					}
				}
			}
		}

		/// <summary>
		/// Updates the registered indiices, so that the device will only hold a range of indices
		/// </summary>
		private void UpdateRegisteredIndicies()
		{
			//Clean old list before updating fresh indices
			if (_registeredIndicies == null)
			{
				_registeredIndicies = new List<int>();
			}
			else
			{
				// The list is rebuilt from scratch on every poll, so indices that have dropped out
				// never linger.
				_registeredIndicies.Clear();
			}

			//Go all over to the registered CPEs
			for (int index = 1; index <= _maxNumOfLinks; index++)
			{
				int cpeTs;
				int obuResourceType = 0;

				//An HSU might have a value != 0, but it can be only obuResourceType = 3
				if (!(TryExtractIntVal(Results, MD.CpeNumberOfTs + index,
					out cpeTs) || TryExtractIntVal(Results,
						MD.HsuResourceType + index,
						out obuResourceType)))
					continue;

				//No more CPEs, exit loop
				if (cpeTs <= 0 && (obuResourceType <= 0 || obuResourceType == 3))
				{
					break;
				}

				_registeredIndicies.Add(index);
			}
		}

		/// <summary>
		/// Updates the system mobility levels structure
		/// </summary>
		private void UpdateMobilityLevelsStructure()
		{
			//Clean old structure before updating new values
			_mobilityLevelsStructure.Clear();

			//Go over all indices
			for (int index = 1; index <= MaxNumOfLinks; index++)
			{
				int mobilityType, mobilityLevel;
				if (
					!(TryExtractIntVal(Results,
						  MD.MobilTypeInBts + index, out mobilityType) &&
					  TryExtractIntVal(Results, MD.MobilLevelInBts + index,
						  out mobilityLevel)))
				{
					// An index is used only when both its type and its level are present.
					continue;
				}
				// Enum.Parse accepts any numeric string, even values not defined in the enum.
				var mobilityTypeEnum =
					(BLConsts.MobilityTypes)
						Enum.Parse(typeof(BLConsts.MobilityTypes),
							mobilityType.ToString());
				var mobilityLevelsEnum =
					(BLConsts.MobilityLevels)
						Enum.Parse(typeof(BLConsts.MobilityLevels),
							mobilityLevel.ToString());

				//Add only active CPEs, with supported mobility types
				if (mobilityTypeEnum != BLConsts.MobilityTypes.Fixed && mobilityTypeEnum != BLConsts.MobilityTypes.Nomadic)
					continue;

				//Add the mobility types to the Mobility Types entry
				if (!_mobilityLevelsStructure.ContainsKey(mobilityTypeEnum))
				{
					_mobilityLevelsStructure
						.Add(mobilityTypeEnum,
							new Dictionary<BLConsts.MobilityLevels, List<int>>());
				}

				if (!_mobilityLevelsStructure[mobilityTypeEnum]
					.ContainsKey(mobilityLevelsEnum))
				{
					_mobilityLevelsStructure[mobilityTypeEnum].Add(mobilityLevelsEnum,
						new List<int>());
				}

				_mobilityLevelsStructure[mobilityTypeEnum][mobilityLevelsEnum]
					.Add(index);
			}
		}

		/// <summary>
		/// This will clear the internal valtiles according to runnning indices which are now reset
		/// </summary>
		private void ClearMonitorData()
		{
			//Clear number of resources
			if (_numberOfResources != null)
			{
				//Init for number of resources
				_numberOfResources.UpdateDownLinkResources(CCpeManagerRemote.SMaxNumOfTimeSlots, true);
				// Both directions are reset to the maximum timeslot count for the device.
				_numberOfResources.UpdateUpLinkResources(CCpeManagerRemote.SMaxNumOfTimeSlots, true);
			}

			if (m_txRxRate != null)
			{
				//Run the clear for Tx/Rx rate
				m_txRxRate.Clear();
			}
			if (_security != null)
			{
				((SecurityBts)_security).Clear();
			}
		}
		protected virtual void ClearCongifData()
		{
			if (m_ethernet != null)
			{
				m_ethernet.Clear();
			}
		}

		private void UpdateHssAssociatedHscsIndicies()
		{
			int numOfHscs;
			if (TryExtractIntVal(Results, MD.HssNumOfAssociatedCU + "0",
				out numOfHscs))
			{
				m_hssData.NumberOfAssociatedHscs = numOfHscs;

				//Clean HSU if there are no More HSUs registered
				if (numOfHscs <= 0)
				{
					m_hssData.EthernetHSCes.Clear();
				}
			}
		}

		/// <summary>
		/// Updates HSS Odus discovery indicies
		/// </summary>
		private void UpdateHssDiscoveryIndicies()
		{
			int numOfOdus;
			if (TryExtractIntVal(Results, MD.HssNumOfDiscoveredOdus + "0",
				out numOfOdus))
			{
				m_hssData.NumberOfDiscoveredOdus = numOfOdus;

				//Clean ODUs if there are no More discovered ODUs
				if (numOfOdus <= 0)
				{
					m_hssData.HssDiscoveryData.Clear();
				}
			}
		}
#endregion
	}
}
