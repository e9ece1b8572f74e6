/*
 * Runs three controllers end to end through small recording views and models that write into one
 * shared log, then checks the exact order of the entries. Each recording model answers a request
 * by calling straight back into the controller it got through SetController. The request, the
 * answer forwarded to the view and the view's own entry therefore happen in one call chain, in a
 * fixed order. The diagnostics and VLAN controllers are built from factories and then disposed;
 * the chat controller takes ready objects and is driven through its methods.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using WmuxMVCControllers;
using WmuxMVCInterfaces;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// 023 controllers over the 024 contracts. The program's views (025 frmGetDiagnostics,
    /// frmVLANConfiguration, frmChat) and models (019) are not built yet, so the views and models
    /// here are small recording ones; the controllers are the parts' own code, created as 011 does.
    /// </summary>
    public class MvcTests
    {
        /// <summary>
        /// Written by every recording class that has a T field. xUnit makes a new instance of the
        /// test class for each test, so each test starts with an empty list.
        /// </summary>
        private readonly List<string> calls = new List<string>();

        private class DiagnosticsView : IGetDiagnosticsViewer
        {
            public MvcTests T; public IGetDiagnosticsViewAdapter C;
            public void SetController(IGetDiagnosticsViewAdapter c) { C = c; }
            // As the dialog does while it is open: clear the cancel flag, ask for the system data.
            public void View() { C.ClearCancelled(); C.RequestedSystemData(); T.calls.Add("cancelled=" + C.OperationCancelled(false)); }
            public void DisposeView() { T.calls.Add("disposeView"); }
            /// <summary>
            /// Writes the step by name only for SystemData and as a number otherwise, so an
            /// unexpected step shows up in the assertion.
            /// </summary>
            public void ResponseDataArrived(StringBuilder sb, int step, bool ok) { T.calls.Add("view:" + ((eSteps)step == eSteps.SystemData ? "SystemData" : step.ToString()) + ":" + sb + ":" + ok); }
        }

        /// <summary>
        /// The cancelled flag starts true, so a logged cancelled=False proves that ClearCancelled
        /// reached the model through the controller. Only SystemDataRequested answers, at once,
        /// with the text sys, the SystemData step and success.
        /// </summary>
        private class DiagnosticsModel : IGetDiagnosticsModel
        {
            public MvcTests T; IGetDiagnosticsModelAdapter c; bool cancelled = true;
            public void SetController(IGetDiagnosticsModelAdapter p) { c = p; }
            public bool OperationCancelled(bool force) { return cancelled; }
            public void ClearCancelled() { cancelled = false; }
            public void SystemDataRequested() { c.ResponseData(new StringBuilder("sys"), (int)eSteps.SystemData, true); }
            public void LinkDataRequested() { } public void EventLogsRequested(ICollectData l) { } public void SitesDataRequested() { }
            public void SpectrumDataRequested() { } public void MonitorDataRequested(int i) { } public void PMDataRequested() { }
            public void ActiveAlarmsDataRequested() { } public void HssEthernetDataRequested() { }
            public void Dispose() { T.calls.Add("model.Dispose"); }
        }

        [Fact]
        public void DiagnosticsControllerPassesRequestsToTheModelAndResultsToTheView()
        {
            // Only the constructor and Dispose are called, so together they produce the whole log.
            // The model's answer reaches the view inside RequestedSystemData, before the view logs
            // the flag, and disposal closes the view before it disposes the model.
            var c = new CGetGiagnosticsController(() => new DiagnosticsView { T = this }, () => new DiagnosticsModel { T = this });
            c.Dispose();
            Assert.Equal(new[] { "view:SystemData:sys:True", "cancelled=False", "disposeView", "model.Dispose" }, calls);
        }

        private class VlanView : IVLANTaggingViewer
        {
            public MvcTests T; IVLANTaggingViewAdapter c;
            public void SetController(IVLANTaggingViewAdapter p) { c = p; }
            /// <summary>
            /// Reads through the controller, logs what the controller then reports, and asks it to
            /// write the data back.
            /// </summary>
            public void View() { c.GetVLANTaggingData(); T.calls.Add("dirty=" + c.IsDirtyData + ",lan2=" + c.LAN2Supported); c.SetVLANTaggingData(); }
            public void DisposeView() { T.calls.Add("disposeView"); }
            public void UpdateVLANTaggingParams(IVLANTaggingData d) { T.calls.Add("params supported=" + d.Supported); }
            public void UpdateSetStatus(eSetStatus s) { T.calls.Add("set:" + (s == eSetStatus.eNotChanged ? "eNotChanged" : s.ToString())); }
        }

        /// <summary>
        /// Serves as its own data object. SetDataRequested answers eSucceeded only when IsDirtyData
        /// is true, and here it is always false.
        /// </summary>
        private class VlanModel : IVLANTaggingModel, IVLANTaggingData
        {
            IVLANTaggingModelAdapter c;
            public void SetController(IVLANTaggingModelAdapter p) { c = p; }
            public void GetDataRequested() { c.ResponseGetData(this); }
            public void SetDataRequested() { c.ResponseSetData(IsDirtyData ? eSetStatus.eSucceeded : eSetStatus.eNotChanged); }
            public bool IsManagementVLANConfigured => false; public bool IsDirtyIngressMode => false; public bool IsDirtyEgressMode => false;
            public bool LAN1Supported => true; public bool LAN2Supported => false; public bool SFPSupported => false; public bool IsDirtyData => false;
            public void Dispose() { }
            public bool Supported => true; public IInterfacePort LAN1 => null; public IInterfacePort LAN2 => null; public IInterfacePort SFP => null; public IInterfacePort WAN => null;
            public bool IsPortDefVIDDirty => false; public bool IsIngressModesDirty => false; public bool IsEgressModesDirty => false; public bool IsLAN1VIDsDirty => false;
            public bool IsLAN2VIDsDirty => false; public bool IsSFPVIDsDirty => false; public bool IsLAN1FilteredVIDsDirty => false; public bool IsLAN2FilteredVIDsDirty => false;
            public bool IsSFPFilteredVIDsDirty => false; public bool IsGbeLimited => false;
        }

        [Fact]
        public void VlanControllerReadsTheDataAndReportsAnUnchangedSet()
        {
            // The data reaches UpdateVLANTaggingParams inside GetVLANTaggingData, the controller
            // then reports the model's false flags, and the set answers eNotChanged. The model's
            // empty Dispose logs nothing.
            new CVLANTaggingController(() => new VlanView { T = this }, () => new VlanModel()).Dispose();
            Assert.Equal(new[] { "params supported=True", "dirty=False,lan2=False", "set:eNotChanged", "disposeView" }, calls);
        }

        private class ChatModel : IChatDataModel
        {
            public event ChatDataUpdatedEventHandler ChatDataUpdated;
            public event TypingUpdatedEventHandler TypingUpdated;
            public event NewMessageEventHandler NewMessageArrived;
            public List<string> ChatMessages { get; } = new List<string>();
            int shown;
            /// <summary>
            /// Reports how many messages came since the last call. With one old message and none
            /// shown yet, added = 1 - 0 = 1, and shown becomes 1.
            /// </summary>
            public void GetHistory(bool opening) { int added = ChatMessages.Count - shown; shown = ChatMessages.Count; ChatDataUpdated?.Invoke(this, new ChatDataUpdatedEventArgs(added)); }
            public void SendNewMessage(string user, string text) { ChatMessages.Add(user + ": " + text); NewMessageArrived?.Invoke(this, EventArgs.Empty); }
            public void SetTyping(bool typing) { TypingUpdated?.Invoke(this, new TypingUpdatedEventArgs(typing)); }
        }

        private class ChatView : IChatDataView
        {
            public MvcTests T;
            public void Show(string user) { T.calls.Add("show '" + user + "'"); }
            public void UpdateView(string text) { T.calls.Add("view " + text); }
            public void UpdateTyping(bool typing) { T.calls.Add("typing " + typing); }
            public void SetController(IChatDataController c) { }
        }

        [Fact]
        public void ChatControllerShowsNewMessagesAndSavesTheHistory()
        {
            var model = new ChatModel();
            model.ChatMessages.Add("old");
            // The old message reaches the view before the typing entry, so it is shown during
            // construction or ChangeUserName. The show entry carries an empty name.
            var c = new CChatDataController(model, new ChatView { T = this });
            c.ChangeUserName("me");
            c.SetTyping(true);
            c.SendNewMessage("hi");
            string file = Path.GetTempFileName();
            // GetTempFileName creates an empty file. After the save it holds each model message
            // followed by a newline.
            c.SaveHistory(file);
            c.Close();
            // The model still takes this message, but no view entry follows it, so the controller
            // no longer reacts once it is closed.
            model.SendNewMessage("x", "after close");
            Assert.Equal(new[] { "view old", "show ''", "typing True", "view me: hi" }, calls);
            Assert.Equal("old" + Environment.NewLine + "me: hi" + Environment.NewLine, File.ReadAllText(file));
            Assert.False(CChatDataController.IsOpened);
            File.Delete(file);
        }
    }
}
