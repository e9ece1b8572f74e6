/*
 * Loads the connection table of one sector and turns it into per-port collections for a dialog.
 * When the view loads, the title is set and an asynchronous CONNECTION_GET request is sent to the
 * sector. InitializeCallback then builds MasterCollection from the reply and raises
 * DataInitialized. A failed request only writes a trace, and a reply of the wrong type shows an
 * error box and closes the dialog.
 */
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using PelveTro.MainScreen.ViewModels;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
    public class RestrictionTableInitializerViewModel : Screen
    {
        private readonly IBtsSector m_bts;
        public event System.Action DataInitialized;

        /// <summary>
        /// Holds one entry per port, in the same order as PortConnections; entry j holds the
        /// connections from every lower-numbered port to port j.
        /// </summary>
        internal List<ConnectionCollection> MasterCollection { get; set; }
        internal IList<IPortConnections> PortConnections { get; set; }
        public bool IsCanceled { get; set; }

        public RestrictionTableInitializerViewModel(IBtsSector bts)
        {
            m_bts = bts;
        }

        protected override void OnViewLoaded(object view)
        {
            // The title is set before the request is sent, so the error box in InitializeCallback
            // can reuse DisplayName as its caption.
            DisplayName = GlobalResource.HsuConnectionTableTitle + " - " + m_bts.Name;
            base.OnViewLoaded(view);
            InitializeTable();
        }

        private void InitializeTable()
        {
            m_bts.GetDataRequest(BLConsts.eMPBLInterrupts.CONNECTION_GET, InitializeCallback, 0);
        }

        private void InitializeCallback(AsyncResponceEventArgs<IUIResponse> e)
        {
            // On this path the dialog stays open and DataInitialized is not raised.
            if (e == null || e.Error != null)
            {
                Trace.WriteLine("ERROR: Callback returned with an Error.\n");
                return;
            }

            // A null DataObject also fails this type test and takes the error path.
            if (!(e.Responce.DataObject is IList<IPortConnections>))
            {
                MessageBoxViewModel.Show(GlobalResource.HsuConnectionTableError, DisplayName, MessageBoxButton.OK, MessageBoxImage.None, false, null);
                TryClose();
                return;
            }

            MasterCollection = new List<ConnectionCollection>();
            PortConnections = e.Responce.DataObject as IList<IPortConnections>;
            // With zero ports MasterCollection stays empty, but DataInitialized is still raised
            // below.
            if (PortConnections.Count > 0)
            {
                foreach (var connection in PortConnections)
                {
                    MasterCollection.Add(new ConnectionCollection(connection.Name, connection.ReadOnlyConnection) { Connections = new List<Connection>() });
                }

                // Only pairs with i < j are read, so each port pair gives one entry. With three
                // ports: entry 0 is empty, entry 1 gets [P0→1], and entry 2 gets [P0→2, P1→2].
                for (var i = 0; i < PortConnections.Count; i++)
                {
                    for (var j = i + 1; j < PortConnections.Count; j++)
                        MasterCollection[j].Connections.Add(new Connection(PortConnections[i].Connections[j]));
                }
                // These lines need at least two ports. With one port the last list is empty, so
                // they are skipped.
                if (MasterCollection.Count > 1)
                {
                    // The last entry's last connection is the pair formed by the second-to-last
                    // port and the last port.
                    MasterCollection[MasterCollection.Count - 1].Connections[MasterCollection[MasterCollection.Count - 1].Connections.Count - 1].IsBlocked = true;
                    MasterCollection[MasterCollection.Count - 1].Tooltip = GlobalResource.HsuConnectionTableTooltipUser;
                    MasterCollection[MasterCollection.Count - 2].Tooltip = GlobalResource.HsuConnectionTableTooltipManagement;
                }
            }
            if (DataInitialized != null)
            {
                DataInitialized();
            }
        }

        public void CancelCommand()
        {
            // IsCanceled is set before TryClose, so code reacting to the close can tell a cancel
            // apart from a normal close.
            IsCanceled = true;
            TryClose();
        }
    }
}
