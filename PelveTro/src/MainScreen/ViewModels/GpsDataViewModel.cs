using LogoFX.ViewModels;
using WmuxDALIntefaces;

namespace PelveTro.MainScreen.ViewModels
{
    /// <summary>
    /// Wraps any device to show its GPS data; subclasses override IsGsu to mark a GSU model.
    /// </summary>
    public class GpsDataViewModel : ObjectViewModel<IDevice>
    {
        #region Public Members

        /// <summary>
        /// Indicates whether model is GSU.
        /// </summary>
        public virtual bool IsGsu { get { return false; } }

        #endregion

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="cpeDirect">IDevice instance</param>
        public GpsDataViewModel(IDevice cpeDirect)
            : base(cpeDirect)
        {
           
        }
    }
}
