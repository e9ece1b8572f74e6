/*
 * Supplies the preface page text of an activation wizard from resource format strings. The device
 * name and topology wording are chosen by whether the model is IBtsPtp, using the point-to-point
 * name in that case and fixed HBS wording otherwise.
 */
using System;
using WmuxCommonCS;
using LogoFX.Data;
using LogoFX.Async;
using WmuxDALIntefaces;
using System.Windows;

namespace PelveTro.Dialogs.ViewModels
{
    internal class PrefaceViewModel : PageViewModel
    {

        public PrefaceViewModel(IDevice device)
            : base(device)
        {
            this.Name = "Preface";
        }
        /// <summary>
        /// ActivationWizardTitle_2 receives two arguments, the device name and then the topology
        /// wording.
        /// </summary>
        public String BodyText
        {
            get
            {
                if (this.Model is IBtsPtp)
                    return string.Format(GlobalResource.ActivationWizardTitle_2, GlobalResource.PtPHbsName, "Point to Point");
                else
                    return string.Format(GlobalResource.ActivationWizardTitle_2, "HBS", "Point to Multipoint");
            }
        }
        /// <summary>
        /// ActivationWizardTitle_1 receives only the device name.
        /// </summary>
        public String HeaderText
        {
            get
            {
                if (this.Model is IBtsPtp)
                    return string.Format(GlobalResource.ActivationWizardTitle_1, GlobalResource.PtPHbsName);
                else
                    return string.Format(GlobalResource.ActivationWizardTitle_1, "HBS");
            }
        }
    }
}
