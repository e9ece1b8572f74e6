namespace WmuxDALIntefaces
{
    /// <summary>
    /// The geoposition sync unit (GSU); callers tell it from the internet sync unit by this type.
    /// </summary>
    public interface IGeoposiotionSyncDevice : ISyncDevice
    {
    }
}
