/*
 * Common base for mobility pages. It owns the observable list of mobility types bound to the type
 * combo and sets the page name from resources. Setting InitialValues to a non-null dictionary
 * triggers InitPageFields, where derived pages build their fields. A null value is ignored, and
 * the dictionary itself is never stored.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using LogoFX.ViewModels;
using WmuxDALIntefaces;
using Caliburn.Micro;
using WmuxCommonCS;
using Consts = WmuxCommonCS.BLConsts;

namespace PelveTro.Dialogs.ViewModels
{
    public abstract class MobilityViewModelBase : PageViewModel
    {
        protected ObservableCollection<Consts.MobilityTypes> _mobilityTypes;

        public ObservableCollection<Consts.MobilityTypes> MobilityType
        {
            get { return _mobilityTypes; }
            set
            {
                _mobilityTypes = value;
                NotifyOfPropertyChange(() => MobilityType);
            }
        }

        protected MobilityViewModelBase(IDevice device)
            : base(device)
        {
            Name = GlobalResource.NomadicPageName;
            _mobilityTypes = new ObservableCollection<Consts.MobilityTypes>();
        }

        internal override Dictionary<Consts.eConfigPages, LogoFX.Data.IModel> InitialValues
        {
            set
            {
                if (value != null)
                {
                    InitPageFields();
                }
            }
        }
    }
}
