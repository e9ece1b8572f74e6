/*
 * Edits link quality detection for one remote unit: an enabled flag and baseline downlink and
 * uplink rates, alongside the unit's current rates. The current rates are shown and can be copied
 * into the baselines through SetFromCurrentCommand. Every property write also sets
 * IsRegistrationEnabled on the RegisterCpeBase passed in, when there is one. SetData sends only
 * changed values as MIB attributes indexed by the unit's ID, and UpdateData copies the edited
 * values into the unit's cached Ethernet settings.
 */
using WmuxDALIntefaces;
using BrireNor.WinForm;
using WmuxCommonCS;
using System.Windows;
using Caliburn.Micro;
using LogoFX.Async;
using BraveRo.Dialogs.ViewModels;
using LogoFX.ViewModels;
using System.Windows.Controls;
using LogoFX.Infra;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Link Quality Detection Configuration ViewModel
    /// </summary>
    public class LinkQualityDetectionHsuConfigViewModel : ObjectViewModel<IBtsSector>
    {
        #region Fields
        bool _isEnabled;
        bool _isEnabledInitial;
        double _baseDl;
        double _baseDlInitial;
        double _baseUl;
        double _baseUlInitial;

        /// <summary>
        /// The registration object may be null; every setter checks before touching it.
        /// </summary>
        ICpeRemote _cpe;
        double _currentDl;
        double _currentUl;
        private RegisterCpeBase m_registerCpe;
        #endregion Fields


        public bool LinkQualityDetectionEnabled
        {
            get { return _isEnabled; }
            // Every set marks registration enabled, even when the value does not change.
            set
            {
                _isEnabled = value;
                if (m_registerCpe != null)
                {
                    m_registerCpe.IsRegistrationEnabled = true;
                }

                NotifyOfPropertyChange(() => LinkQualityDetectionEnabled);
            }
        }

        public double BaseDl
        {
            get { return _baseDl; }
            set
            {
                _baseDl = value;
                if (m_registerCpe != null)
                {
                    m_registerCpe.IsRegistrationEnabled = true;
                }

                NotifyOfPropertyChange(() => BaseDl);
            }
        }

        public double BaseUl
        {
            get { return _baseUl; }
            set
            {
                _baseUl = value;
                if (m_registerCpe != null)
                {
                    m_registerCpe.IsRegistrationEnabled = true;
                }

                NotifyOfPropertyChange(() => BaseUl);
            }
        }

        /// <summary>
        /// The current rates are set only from inside the assembly; they never count toward IsDirty
        /// and are never written by SetData.
        /// </summary>
        public double CurrentDl
        {
            get { return _currentDl; }
            internal set
            {
                _currentDl = value;
                if (m_registerCpe != null)
                {
                    m_registerCpe.IsRegistrationEnabled = true;
                }
                
                NotifyOfPropertyChange(() => CurrentDl);
            }
        }

        public double CurrentUl
        {
            get { return _currentUl; }
            internal set
            {
                _currentUl = value;
                if (m_registerCpe != null)
                {
                    m_registerCpe.IsRegistrationEnabled = true;
                }

                NotifyOfPropertyChange(() => CurrentUl);
            }
        }

        public System.Windows.Input.ICommand SetFromCurrentCommand
        {
            // Enabled only while detection is on; it assigns through the properties, so
            // notifications are raised and the registration flag is set.
            get { return ActionCommand.When(() => _isEnabled).Do(() => { BaseDl = CurrentDl; BaseUl = CurrentUl;});}
        }

        #region Constructor

        public LinkQualityDetectionHsuConfigViewModel(IBtsSector hbs, ICpeRemote cpe, RegisterCpeBase registerCpe)
            : base(hbs)
        {
            
            _cpe = cpe;

            // The unit's Ethernet object must cast to IEthernetCpe or construction throws.
            IEthernetCpe cpe_eth = (IEthernetCpe)cpe.Ethernet;
            // Baselines are set through fields, so no notification or registration flag change
            // occurs here.
            _baseDl = cpe_eth.LinkQualityDetection.BaseDownlink;
            _baseDlInitial = _baseDl;
            _baseUl = cpe_eth.LinkQualityDetection.BaseUplink;
            _baseUlInitial = _baseUl;
            // These use the properties, but m_registerCpe is assigned only at the end, so building
            // the view model never sets the registration flag.
            CurrentDl = cpe_eth.LinkQualityDetection.CurrentDownlink;
            CurrentUl = cpe_eth.LinkQualityDetection.CurrentUplink;
            _isEnabled = cpe_eth.LinkQualityDetection.IsEnabled;
            _isEnabledInitial = _isEnabled;
            m_registerCpe = registerCpe;
        }

        #endregion Constructor


        /// <summary>
        /// Copies the edited values onto the unit's cached state, then makes the enabled flag sent
        /// the initial value, so IsDirty no longer reflects an enable change afterwards.
        /// </summary>
        public void UpdateData()
        {
            IEthernetCpe cpe_eth = (IEthernetCpe)_cpe.Ethernet;
            cpe_eth.LinkQualityDetection.BaseDownlink = _baseDl;
            cpe_eth.LinkQualityDetection.BaseUplink = _baseUl;
            cpe_eth.LinkQualityDetection.CurrentDownlink = CurrentDl;
            cpe_eth.LinkQualityDetection.CurrentUplink = CurrentUl;
            cpe_eth.LinkQualityDetection.IsEnabled = _isEnabled;
            _isEnabledInitial = _isEnabled;
        }

        public bool IsDirty
        {
            get
            {
                // Baseline changes count only while enabled; a change to the enabled flag always
                // counts.
                if (_isEnabled != _isEnabledInitial)
                {
                    return true;
                }
                if (_isEnabled)
                {
                    if (_baseDl != _baseDlInitial || _baseUl != _baseUlInitial)
                    {
                        return true;
                    }

                }
                return false;
            }
        }

        public void SetData()
        {
            if (IsDirty)
            {
                if (_isEnabled != _isEnabledInitial)
                {
                    // The enabled flag is written as 2 for on and 1 for off, for this unit's ID
                    // only.
                    Model.SetAttributeData(MibAttributes.LinkQualityHsuActive, _isEnabled ? 2 : 1, _cpe.CpeId);
                }
                // Baselines are sent only while enabled. SetData does not update any snapshot, so
                // baseline changes stay dirty after a write.
                if (_isEnabled)
                {
                    if (_baseDl != _baseDlInitial)
                    {
                        Model.SetAttributeData(MibAttributes.LinkQualityHsuBaselineDownlink, _baseDl, _cpe.CpeId);
                    }
                    if (_baseUl != _baseUlInitial)
                    {
                        Model.SetAttributeData(MibAttributes.LinkQualityHsuBaselineUplink, _baseUl, _cpe.CpeId);
                    }
                }
            }
        }
    }
}
