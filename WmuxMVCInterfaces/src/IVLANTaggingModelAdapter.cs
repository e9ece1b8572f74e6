namespace WmuxMVCInterfaces
{
    using WmuxCommonCS;
    
    /// <summary>
    /// eNotChanged means nothing was dirty, so the set sent nothing to the unit.
    /// </summary>
    public enum eSetStatus { eSucceeded, eNotChanged, eFailed, SetRequested = eSucceeded, NotChanged = eNotChanged, Error = eFailed,
        // Names of 025's VLAN form: nothing changed closes it without a retry.
        Succeed = eSucceeded, FailedWithNoRetry = eNotChanged, Failed = eFailed }
        
    /// <summary>
    /// Asynchronous replies from the model to the controller after get or set requests.
    /// </summary>
    public interface IVLANTaggingModelAdapter
    {
        void ResponseGetData(IVLANTaggingData p_VLANTaggingObj);
        void ResponseSetData(eSetStatus p_status);
    }
}
