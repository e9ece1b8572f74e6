namespace BrireNor.WinForm.Properties
{
    using System.Drawing;
    using System.Resources;

    /// <summary>
    /// The upgrade screen's pictures (Properties/Resources.resx; blank placeholders in Resources/).
    /// </summary>
    internal static class Resources
    {
        private static ResourceManager _resourceManager;

        internal static ResourceManager ResourceManager
        {
            get
            {
                return _resourceManager ?? (_resourceManager = new ResourceManager("BrireNor.WinForm.Properties.Resources", typeof(Resources).Assembly));
            }
        }

        internal static Bitmap AddTableHS
        {
            get { return (Bitmap)ResourceManager.GetObject("AddTableHS"); }
        }

        internal static Bitmap CascadeWindowsHS
        {
            get { return (Bitmap)ResourceManager.GetObject("CascadeWindowsHS"); }
        }

        internal static Bitmap DeleteHS
        {
            get { return (Bitmap)ResourceManager.GetObject("DeleteHS"); }
        }

        internal static Bitmap DocumentHS
        {
            get { return (Bitmap)ResourceManager.GetObject("DocumentHS"); }
        }

        internal static Bitmap ImportXMLHS
        {
            get { return (Bitmap)ResourceManager.GetObject("ImportXMLHS"); }
        }

        internal static Bitmap Play
        {
            get { return (Bitmap)ResourceManager.GetObject("Play"); }
        }

        internal static Bitmap ShowGridlines2HS
        {
            get { return (Bitmap)ResourceManager.GetObject("ShowGridlines2HS"); }
        }

        internal static Bitmap Stop
        {
            get { return (Bitmap)ResourceManager.GetObject("Stop"); }
        }

        internal static Bitmap saveHS
        {
            get { return (Bitmap)ResourceManager.GetObject("saveHS"); }
        }

        internal static Bitmap site_A
        {
            get { return (Bitmap)ResourceManager.GetObject("site_A"); }
        }

        internal static Bitmap site_B
        {
            get { return (Bitmap)ResourceManager.GetObject("site_B"); }
        }
    }
}
