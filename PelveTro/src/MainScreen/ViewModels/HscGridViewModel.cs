/*
 * View model for a sync device shown in a grid; it adds only a help ID to the object wrapper.
 */
using LogoFX.ViewModels;
using WmuxDALIntefaces;


namespace PelveTro.MainScreen.ViewModels
{
    public class HscGridViewModel : ObjectViewModel<ISyncDevice>, IHaveHelpId
    {
        #region IHaveHelpId

        /// <summary>
        /// Gets the help ID.
        /// </summary>
        /// <value>
        /// The help ID.
        /// </value>
        public string HelpID
        {
            get
            {
                // Full runtime type name, unique per derived class.
                return GetType().ToString();
            }
        }

        #endregion

        public HscGridViewModel(ISyncDevice device) : base(device)
        {
            
        }
    }
}
