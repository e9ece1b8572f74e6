namespace WmuxMVCInterfaces
{
    using WmuxCommonCS;
    
    /// <summary>
    /// eNotChanged means nothing was dirty, so the set sent nothing to the unit.
    /// </summary>
    public enum eSetStatus { eSucceeded, eNotChanged, eFailed }
        
    /// <summary>
    /// Asynchronous replies from the model to the controller after get or set requests.
    /// </summary>
    public interface IVLANTaggingModelAdapter
    {
        void ResponseGetData(IVLANTaggingData p_VLANTaggingObj);
        void ResponseSetData(eSetStatus p_status);
    }
}
