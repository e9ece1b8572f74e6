namespace PelveTro.MainScreen.ViewModels
{
    using WmuxDALIntefaces;

    /// <summary>
    ///   Bts View Model.
    /// </summary>
    public class BtsDeviceViewModel : DeviceViewModel<IDevice>
    {
        /// <summary>
        ///   Init Bts View Model.
        /// </summary>
        public BtsDeviceViewModel(IDevice device)
            : base(device)
        {
        }
    
        /// <summary>
        ///   Dispose
        /// </summary>
        public override void Dispose()
        {
            // Only MapData is released; the base Dispose is not called.
            if (MapData != null)
            {
                MapData.Dispose();
            }
        }
    }
}
