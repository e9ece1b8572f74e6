/*
 * Declares writable map background settings: a map-provider flag, a map caching flag, a background
 * path, the default view mode and the provider type.
 */
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces;
using System.ComponentModel;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface IMapBackgroundProvider : IModel, INotifyPropertyChanged, IHaveId<int>, IClonable<IMapBackgroundProvider>
    {
        bool IsMapProvider { get; set; }

        bool CacheMapEnabled { get; set; }

        string MapBackgroundPath { get; set; }

        GlobalConsts.MapDefaultViewOption DefaultMapMode { get; set; }

        MapProviderType MapProviderType { get; set; }
    }
}
