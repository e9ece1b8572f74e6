/*
 * Declares an internal class that has no members.
 */
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl.Classes.SiteSurveyor
{
    internal class ThroughputTestHelper
    {
    }
}
