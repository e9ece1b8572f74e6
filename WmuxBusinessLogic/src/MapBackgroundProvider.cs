/*
 * Serializable settings model for the map background: whether a map provider is used, which
 * provider, map caching and a background path, plus a default view mode. The first four setters
 * raise property-change notifications so bound views update. Clone copies all five values into a
 * new instance, and equality compares the four notifying ones.
 */
namespace WmuxBusinessLogic
{
    using System;

    using LogoFX.Data;

    using WmuxDALIntefaces;

    using WmuxCommonCS;

    [Serializable]
    public class MapBackgroundProvider : Model, IMapBackgroundProvider
    {
        private bool _isMapProvider;
        private MapProviderType _mapProviderType;
        
        /// <summary>
        /// New instances start with caching on; the other fields start at their type defaults.
        /// </summary>
        private bool _cacheMapEnabled = true;
        private string _mapBackgroundPath;

        public bool IsMapProvider
        {
            get { return _isMapProvider; }
            set
            {
                _isMapProvider = value;
                NotifyOfPropertyChange(() => IsMapProvider);
            }
        }

        public MapProviderType MapProviderType
        {
            get { return _mapProviderType; }
            set
            {
                _mapProviderType = value;
                NotifyOfPropertyChange(() => MapProviderType);
            }
        }

        public bool CacheMapEnabled
        {
            get { return _cacheMapEnabled; }
            set
            {
                _cacheMapEnabled = value;
                NotifyOfPropertyChange(() => CacheMapEnabled);
            }
        }
        
        public string MapBackgroundPath
        {
            get { return _mapBackgroundPath; }
            set
            {
                _mapBackgroundPath = value;
                NotifyOfPropertyChange(() => MapBackgroundPath);
            }
        }

        /// <summary>
        /// Unlike the others, this raises no change notification and is left out of both Equals
        /// overloads, so two providers that differ only here compare equal.
        /// </summary>
        public GlobalConsts.MapDefaultViewOption DefaultMapMode { get; set; }

        public IMapBackgroundProvider Clone()
        {
            return new MapBackgroundProvider()
            {
                IsMapProvider = IsMapProvider,
                MapProviderType = MapProviderType,
                CacheMapEnabled = CacheMapEnabled,
                MapBackgroundPath = MapBackgroundPath,
                DefaultMapMode = DefaultMapMode
            };
        }

        public bool Equals(MapBackgroundProvider other)
        {
            // string.Equals treats two null paths as equal and compares text ordinally, so paths
            // that differ only in case are unequal.
            return IsMapProvider == other.IsMapProvider &&
                MapProviderType == other.MapProviderType &&
                CacheMapEnabled == other.CacheMapEnabled &&
                string.Equals(MapBackgroundPath, other.MapBackgroundPath);
        }

        /// <summary>
        /// A null argument goes to the base reference equality, which is false. Any other type
        /// also returns false.
        /// </summary>
        public override bool Equals(object obj)
        {
            if(obj == null)
                return base.Equals(obj);
            if (!(obj is MapBackgroundProvider))
                return false;
            return Equals(obj as MapBackgroundProvider);
        }

        /// <summary>
        /// The hash comes from the base class, not from the fields compared in Equals.
        /// </summary>
        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
