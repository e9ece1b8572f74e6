using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Classes.SiteSurveyor;

namespace WmuxDALImpl.Classes.SiteSurveyor
{
    /// <summary>
    /// Currently has no members.
    /// </summary>
    internal class ThroughputTestHelper
    {
    }
}
