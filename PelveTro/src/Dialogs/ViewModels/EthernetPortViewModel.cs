/*
 * Wraps one Ethernet port of a device for display. The constructor picks the desired-mode strings
 * the user can choose from, based on the port index (1, 2 or 3) and the device's capabilities. It
 * also builds a consumption and voltage tooltip when the port reports properties. A command adds
 * the port's current CRC error count to a zero-based counter on both the model and the matching
 * port in the device's list.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using WmuxDALIntefaces;
using WmuxCommonCS;
using LogoFX.ViewModels;
using LogoFX.Infra;
using System.Windows.Input;

namespace PelveTro.Dialogs.ViewModels
{
    public class EthernetPortViewModel : ObjectViewModel<IEthernetPort>
    {
        /// <summary>
        /// Used to read capabilities while the mode list is built, and to find the device's
        /// matching port entry when zeroing CRC errors.
        /// </summary>
        private readonly IDevice _device;

        /// <summary>
        /// BuildDisplayValues needs _device, so the field is assigned first.
        /// </summary>
        public EthernetPortViewModel(IEthernetPort port, IDevice device)
            :   base(port)
        {
            _device = device;
            BuildDisplayValues(port.PortIndex);
            if (Model.HasProperties)
            {
                // For example, consumption 350 and voltage 48 produce "Consumption: 350 mA", then
                // "Voltage: 48 V" on a new line.
                PropertiesTooltip = string.Format("Consumption: {0} mA \nVoltage: {1} V",
                    Model.PortProperties.Consumption, Model.PortProperties.Voltage);
            }
        }

        public ICommand ZeroCrcErrorCounterCommand
        {
            get
            {
                // A new command object is created on each read.
                return ActionCommand.Do(ZeroCrcErrorCounter);
            }
        }

        public bool PropertiesButtonVisibility
        {
            get
            {
                return Model.HasProperties;
            }
        }

        private void ZeroCrcErrorCounter()
        {
            // First needs a port in the device list with the same PortIndex. Both counters grow by
            // the current CrcErrors, so calling this twice adds the count twice.
            _device.Ethernet.Ports.First(port => port.PortIndex == Model.PortIndex).CrcErrorsZeroBasedCounter+=Model.CrcErrors;
            Model.CrcErrorsZeroBasedCounter += Model.CrcErrors;
        }

        /// <summary>
        /// Port indexes other than 1, 2 and 3 leave AvailableDesiredModes null.
        /// </summary>
        private void BuildDisplayValues(int index)
        {
            switch (index)
            {
                case 1:
                    AvailableDesiredModes = new List<string>
                    {
                        GlobalResource.genMsg_WmuxLAN10_HD,
                        GlobalResource.genMsg_WmuxLAN100_HD,
                        GlobalResource.genMsg_WmuxLAN10_FD,
                        GlobalResource.genMsg_WmuxLAN100_FD,
                        GlobalResource.genMsg_WmuxLANAutoDetect
                    };

                    if (_device.Ethernet.GbeOduSupported)
                    {
                        // Index 4 holds AutoDetect, so AutoSense lands just before it: 10 HD, 100
                        // HD, 10 FD, 100 FD, AutoSense, AutoDetect.
                        AvailableDesiredModes.Insert(4, GlobalResource.genMsg_WmuxLANAutoSense);
                    }
                    
                    // BTS and sync devices get no Disabled option on port 1.
                    if (!(_device is IBts) && !(_device is ISyncDevice))
                    {
                        AvailableDesiredModes.Add(GlobalResource.genMsg_WmuxLANDisabled);
                    }
                    break;

                case 2:

                    // When the device has the secondary management interface feature, its
                    // supported-mode number alone chooses the list and the method returns,
                    // skipping the SFP and integrated-antenna checks. A number that matches none
                    // of the four modes sets no list.
                    if (_device.Support.FeatureExist(SwFeature.SecondaryManagementInterface))
                    {
                        int modesIndex = _device.Support.FeatureSupportedMode(SwFeature.SecondaryManagementInterface);
                        if (modesIndex == (int)EthernetIpAddress.SecondardyManagementVlanLanModes.OnlyDisabled)
                        {
                            AvailableDesiredModes= new List<string>
                            {
                                GlobalResource.genMsg_WmuxLANDisabled,
                            };
                        }
                        else if (modesIndex == (int)EthernetIpAddress.SecondardyManagementVlanLanModes.CanControlAutoNegotiation)
                        {
                            AvailableDesiredModes = new List<string>
                            {
                                GlobalResource.genMsg_WmuxLAN10_HD,
                                GlobalResource.genMsg_WmuxLAN100_HD,
                                GlobalResource.genMsg_WmuxLAN10_FD,
                                GlobalResource.genMsg_WmuxLAN100_FD,
                                GlobalResource.genMsg_WmuxLANDisabled
                            };  
                        }
                        else if (modesIndex == (int)EthernetIpAddress.SecondardyManagementVlanLanModes.CanControlAutoNegotiationAnd1GigFd)
                        {
                            AvailableDesiredModes = new List<string>
                            {
                                GlobalResource.genMsg_WmuxLAN1G_FD,
                                GlobalResource.genMsg_WmuxLAN10_HD,
                                GlobalResource.genMsg_WmuxLAN100_HD,
                                GlobalResource.genMsg_WmuxLAN10_FD,
                                GlobalResource.genMsg_WmuxLAN100_FD,
                                GlobalResource.genMsg_WmuxLANDisabled
                            }; 
                        }
                        else if (modesIndex == (int)EthernetIpAddress.SecondardyManagementVlanLanModes.AutoNegotiationOnly)
                        {
                            AvailableDesiredModes = new List<string>
                            {
                                GlobalResource.genMsg_WmuxLANAutoDetect,
                                GlobalResource.genMsg_WmuxLANDisabled
                            }; 
                        }
                        return;
                    }
                    
                    else if (Model.PortName.Contains("SFP"))
                    {
                        AvailableDesiredModes = new List<string>
                        {
                            GlobalResource.genMsg_WmuxLAN1G_FD,
                            GlobalResource.genMsg_WmuxLANDisabled
                        };
                    }
                    else if (_device is ICpe && IsIntergratedBsa(_device as ICpe) && (_device as ICpe).Support.Lan2Supported == false)
                    {
                        AvailableDesiredModes = new List<string>
                        {
                            GlobalResource.genMsg_WmuxLANAutoSense,
                            GlobalResource.genMsg_WmuxLANDisabled
                        };
                    }
                    else if (_device is IBts && IsIntergratedBsa(_device as IBts) && (_device as IBts).Support.Lan2Supported==false)
                    {
                        AvailableDesiredModes = new List<string>
                        {
                            GlobalResource.genMsg_WmuxLANAutoSense,
                            GlobalResource.genMsg_WmuxLANDisabled
                        };
                    }
                    else
                    {
                        // The default port-2 list matches port 1, except that Disabled is always
                        // added.
                        AvailableDesiredModes= new List<string>
                        {
                            GlobalResource.genMsg_WmuxLAN10_HD,
                            GlobalResource.genMsg_WmuxLAN100_HD,
                            GlobalResource.genMsg_WmuxLAN10_FD,
                            GlobalResource.genMsg_WmuxLAN100_FD,
                            GlobalResource.genMsg_WmuxLANAutoDetect
                        };

                        if (_device.Ethernet.GbeOduSupported)
                        {
                            AvailableDesiredModes.Insert(4, GlobalResource.genMsg_WmuxLANAutoSense);
                        }

                        AvailableDesiredModes.Add(GlobalResource.genMsg_WmuxLANDisabled);
                    }
                    break;

                case 3:

                    AvailableDesiredModes = new List<string>
                    {
                        GlobalResource.genMsg_WmuxLAN10_HD,
                        GlobalResource.genMsg_WmuxLAN100_HD,
                        GlobalResource.genMsg_WmuxLAN10_FD,
                        GlobalResource.genMsg_WmuxLAN100_FD,
                        GlobalResource.genMsg_WmuxLANAutoDetect
                    };
                    if (_device.Ethernet.GbeOduSupported)
                    {
                        AvailableDesiredModes.Insert(4, GlobalResource.genMsg_WmuxLANAutoSense);
                    }
                    // With DisablePoe, the port is marked as PoE and the single Disabled choice is
                    // split into disabling data and disabling PoE.
                    if (_device.Support.DisablePoe)
                    {
                        IsPoePort = true;
                        AvailableDesiredModes.Add(GlobalResource.genMsg_WmuxLANDisabledData);
                        AvailableDesiredModes.Add(GlobalResource.genMsg_WmuxLANDisabledPoe);
                    }
                    else
                    {
                        AvailableDesiredModes.Add(GlobalResource.genMsg_WmuxLANDisabled);
                    }
                    break;
            }
        }

        /// <summary>
        /// Set only inside BuildDisplayValues, so later changes to the device do not rebuild it.
        /// </summary>
        public IList<string> AvailableDesiredModes
        {
            get;
            private set;
        }

        /// <summary>
        /// Set to true only when port 3 is built with DisablePoe support. Outside code can also set
        /// it.
        /// </summary>
        public bool IsPoePort
        {
            get;
            set;
        }

        public string PropertiesTooltip
        {
            get;
            private set;
        }
        /// <summary>
        /// Returns true when the antenna connection type is Integrated.
        /// </summary>
        private bool IsIntergratedBsa(IHaveAntenna device)
        {
            return (device.Antenna.AntennaConnectionType == GlobalConsts.eAntennaConnectionType.Integrated);

        }

    }
}
