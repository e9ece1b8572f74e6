/*
 * Holds a map from eQueryStages to query objects that a subclass constructor fills, and routes
 * requests to those objects. FillQueries runs every registered query against one shared result
 * dictionary, and FillQuery runs just one. The remaining methods forward attribute, index and
 * activation changes to the query registered under a key and do nothing when the key is absent.
 */
using System;
using System.Collections.Generic;

using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public abstract class QueriesHelper
    {
        /// <summary>
        /// Must be assigned by the subclass constructor, because every method below uses it without
        /// a null check.
        /// </summary>
        protected Dictionary<GlobalConsts.eQueryStages, ITypeQueryBase> _queries;

        public void FillQueries(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries, MibDeviceTypes deviceType, long supportedReleaseMask = 0,
            Dictionary<SwFeature, SwFeatureLogic> featuresList = null)
        {
            // Each query is updated with this call's device type, release mask and feature list
            // immediately before it fills. For the query classes in this document, stages already
            // in the dictionary are left untouched.
            _queries.Values.ForEach(query =>
                                        {
                                            query.UpdateQuery(deviceType, supportedReleaseMask, featuresList);
                                            query.FillQuery(queries);
                                        });
        }

        public void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries, GlobalConsts.eQueryStages queryType, MibDeviceTypes deviceType, long supportedReleaseMask = 0)
        {
            // An unregistered queryType is only logged and adds nothing. A registered one is
            // updated with a null feature list, unlike FillQueries, which passes featuresList
            // through.
            if (_queries.ContainsKey(queryType))
            {
                _queries[queryType].UpdateQuery(deviceType, supportedReleaseMask, null);
                _queries[queryType].FillQuery(queries);
            }
            else
            {
                ErrorLogger.AddToLog("query type {0} already full.", queryType);
            }
        }

        public void AddAttributeToQuery(GlobalConsts.eQueryStages queryType, CMibAttribute attribute)
        {
            // Unknown stages are ignored silently, here and in the two update methods below.
            if (_queries.ContainsKey(queryType))
            {
                _queries[queryType].AddAttribute(attribute);
            }
        }

        public void UpdateIndexes(GlobalConsts.eQueryStages queryType, List<string> attributes, List<string> indexes)
        {
            if (_queries.ContainsKey(queryType))
            {
                _queries[queryType].UpdateAtrributesIndexes(attributes, indexes);
            }
        }

        public void UpdateActivation(GlobalConsts.eQueryStages queryType, List<string> attributes, bool activated)
        {
            if (_queries.ContainsKey(queryType))
            {
                _queries[queryType].UpdateAttributesActivation(attributes, activated);
            }
        }

    }
}
