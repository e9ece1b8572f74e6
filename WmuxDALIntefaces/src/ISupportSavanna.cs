/*
 * Extends ISupport directly rather than ISupportMp, so it carries AgentVersion plus a single
 * NewCliSupported flag and none of the MP capability flags.
 */
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface ISupportSavanna : ISupport
    {
        bool NewCliSupported { get; }
    }
}
