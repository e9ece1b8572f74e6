namespace PelveTro.Extensions
{
    using Caliburn.Micro;
    using LogoFX.ViewModels;
    using WmuxCommonCS;
    using WmuxDALIntefaces;

    /// <summary>
    ///     Implementation of <see cref="ICommandsServiceFactory" />.
    /// </summary>
    public class CommandsServiceFactory : ICommandsServiceFactory
    {
        /// <summary>
        ///     Creates an instance of <see cref="ICommandsService" />.
        /// </summary>
        /// <typeparam name="T">The type of the device.</typeparam>
        /// <param name="device">
        ///     The device to create commands for.
        /// </param>
        /// <returns>
        ///     An instance of commands service.
        /// </returns>
        public ICommandsService CreateInstance<T>(IDevice device) where T : IDevice
        {
            ICommandsService service = null;
            // Selection is by the simple name of T, not by the device's runtime type, so T must be
            // the interface itself; the cast that follows throws if the device does not implement
            // it.
            switch (typeof(T).Name)
            {
                case "ICpeRemote":
                    var type = ((ICpeRemote)device).MobilityType;
                    // Nomadic and Highways units get the mobile command set; every other mobility
                    // type falls through to the standard remote set.
                    if (type == BLConsts.MobilityTypes.Nomadic
                        || type == BLConsts.MobilityTypes.Highways)
                    {
                        service = new CpeMobileRemoteCommandsService(device);
                    }
                    else
                    {
                        service = new CpeRemoteCommandsService(device);
                    }

                    break;
                case "IBts":
                    service = new BtsCommandsService((IBts)device);
                    break;
            }

            // Null for any T other than ICpeRemote or IBts, so callers must handle a missing
            // service.
            return service;
        }

        /// <summary>
        ///     Gets or sets the collection of selected items.
        /// </summary>
        public IObservableCollection<IObjectViewModel<IDevice>> SelectedItems { get; set; }
    }
}
