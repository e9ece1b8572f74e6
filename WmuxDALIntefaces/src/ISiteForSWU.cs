/*
 * A site is initialized with a SiteDataSwu value, which it then exposes.
 */
using LogoFX.Data;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface ISiteForSWU
    {
        void Init(SiteDataSwu siteData);
        SiteDataSwu SiteData { get; }
    }
}
