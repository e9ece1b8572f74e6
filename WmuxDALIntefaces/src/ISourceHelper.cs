/*
 * Declares one lookup that returns the default package path string for a given eProjectType.
 */
using static WmuxCommonCS.GlobalConsts;

namespace WmuxDALIntefaces
{
    public interface ISourceHelper
    {
        string GetDefaultPackagePath(eProjectType eBts);
    }
}
