/*
 * Factory delegates create the VLAN view and model. The view displays parameters and set results,
 * reports through its adapter, and is disposed explicitly.
 */
namespace WmuxMVCInterfaces
{
    public delegate IVLANTaggingViewer VLANTaggingViewFactory();
    public delegate IVLANTaggingModel VLANTaggingModelFactory();

    public interface IVLANTaggingViewer
    {
        void UpdateSetStatus(eSetStatus p_status);
        void UpdateVLANTaggingParams(IVLANTaggingData p_VLANTaggingObj);
        void View();
        void DisposeView();
        void SetController(IVLANTaggingViewAdapter p_controller);
    }
}
