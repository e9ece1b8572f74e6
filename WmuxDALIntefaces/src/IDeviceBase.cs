/*
 * Base device contract: identity and reachability properties, plus request methods that read or
 * write device data by interrupt. Results are reported through optional LogoFX callbacks.
 */
using System.Collections.Generic;
using LogoFX.Async;
using LogoFX.Data;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// Base interface for handling base device functionality like object initialization , get/set data methods.
    /// </summary>
    public interface IDeviceBase : IModel
    {
        string Name { get; }

        string SessionId { get; }

        string Location { get; }

        bool IsAccessible { get; }

        GlobalConsts.eProjectType ProjectType { get; }

        bool HasDataToSet { get; }

        /// <summary>
        /// The callback and MIB index are optional, so a call with only an interrupt is valid and
        /// passes null and 0.
        /// </summary>
        void GetDataRequest(BLConsts.eMPBLInterrupts interrupt, ResultCallback<IUIResponse> callback = null, int mibIndex = 0);

        void SetAttributeData(string mibName, object mibValue, int mibIndex = 0);

        void SetAttributeData(string mibName, object mibValue, List<int> mibIndexes);


        /// <summary>
        /// With no arguments, the interrupt defaults to None and the callback to null.
        /// </summary>
        void SetDataRequest(BLConsts.eMPBLInterrupts interrupt = BLConsts.eMPBLInterrupts.None, ResultCallback<IUIResponse> callback = null);

        void SetDataRequest(BLConsts.eMPBLInterrupts interrupt, ResultCallback<IUIResponse> callback,GlobalConsts.eCommunityType communityType);

        /// <summary>
        /// Sends raw bytes for one variable at one index, unlike the object-valued setters.
        /// </summary>
        void SetHexDataRequest(BLConsts.eMPBLInterrupts type,string variable,int index,byte[] bytesString, ResultCallback<IUIResponse> callback);

        void SetModelParameters(IModel newModelParameters, List<int> mibIndexes);

        void InsertAttributeData(string mibName, object mibValue, int mibIndex = 0, int insertIndex = 0);
    }
}
