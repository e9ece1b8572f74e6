/*
 * Creates one spectrum data provider lazily and caches it, choosing the type from the interfaces
 * of the current data layer. CleanUp drops the cached instance, so the next call builds a new one
 * for whatever layer is then active.
 */
using System;
using Caliburn.Micro;
using WmuxDALIntefaces;

namespace WmuxSpectrum
{
    public class SpectrumDataFactory
    {
        private static ISpectrumDataProvider _dataProvider;

        public static ISpectrumDataProvider GetSpectrumDataProvider()
        {
            // Later calls return the cached provider even if the data layer has changed since;
            // only CleanUp clears it.
            if (_dataProvider != null)
            {
                return _dataProvider;
            }

            var userDataLayer = IoC.Get<IDataAccess>().DataLayer;

            // The checks are independent, so if the layer implements more than one interface, the
            // last match (point-to-point) wins.
            if (userDataLayer is ISector)
            {
                _dataProvider = new SectorSpectrumDataProvider();
            }

            if (userDataLayer is ICpeDataLayer)
            {
                _dataProvider = new CpeDirectSpectrumDataProvider();
            }

            if (userDataLayer is IPtpDataLayer)
            {
                _dataProvider = new PointToPointSpectrumDataProvider();
            }

            // A layer matching none of the three interfaces throws, and nothing is cached.
            if (_dataProvider == null)
            {
                throw new InvalidOperationException("ERROR::SpectrumDataFactory - Incompatible Data layer");
            }

            return _dataProvider;
        }

        public static void CleanUp()
        {
            _dataProvider = null;
        }

        public static SpectrumCommunicationService Communicator
        {
            get
            {
                if (_dataProvider == null)
                {
                    // May throw the InvalidOperationException above when the data layer type is
                    // not supported.
                    _dataProvider = GetSpectrumDataProvider();
                }

                return _dataProvider.Communication;
            }
        }
    }
}
