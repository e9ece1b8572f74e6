/*
 * Lets a user view and edit a sector's restriction table, a square matrix of flags saying whether
 * each pair of rows may connect. InitializeTable asks the sector for the table, and
 * InitializeCallback turns the returned rows into ConnectionCollection objects that hold
 * Connection checkboxes for the lower triangle of the matrix. CheckAll and UnCheck change only
 * these checkboxes. ApplyAndClose copies changed checkboxes back into the rows, keeps just the
 * rows it touched and sends them to the device. SetCallback closes the screen once the device
 * replies.
 */
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;
using LogoFX.Async;
using LogoFX.Infra;
using Caliburn.Micro;
using System.Windows;
using System.Windows.Input;


namespace PelveTro.MainScreen.ViewModels
{
    internal class RestrictionTableViewModel : Screen
    {
        /// <summary>
        /// Raised once loaded data is in place, either by the constructor that takes existing data
        /// or at the end of a successful load callback.
        /// </summary>
        public event System.Action DataLoaded;

        private readonly IBtsSector m_bts;

        /// <summary>
        /// Rows as received from the device, where m_connections[i].Connections[j] is the flag for
        /// the pair i and j.
        /// </summary>
        private IList<IPortConnections> m_connections;

        public IList<IPortConnections> Connections
        {
            get { return m_connections; }
        }

        public IBtsSector Device
        {
            get { return m_bts; }
        }

        public List<ConnectionCollection> MasterCollection 
        {
            get { return m_masterCollection; }
            set 
            {
                m_masterCollection = value;
                NotifyOfPropertyChange(() => MasterCollection);
            }
        }

        /// <summary>
        /// One collection per row. Collection j holds j Connection objects, one for each lower
        /// index, so collection 0 is empty.
        /// </summary>
        private List<ConnectionCollection> m_masterCollection = new List<ConnectionCollection>();

        public RestrictionTableViewModel(IBtsSector bts)
        {
            m_bts = bts;
        }

        public RestrictionTableViewModel(IBtsSector bts, List<ConnectionCollection> masterCollection, IList<IPortConnections> connections)
        {
            m_bts = bts;
            m_masterCollection = masterCollection;
            m_connections = connections;

            // No request is sent on this path, so DataLoaded is raised through the UI thread
            // dispatch helper once the supplied data has been stored.
            System.Windows.Threading.Dispatch.BeginOnUiThread(() =>
            {   
                 if (DataLoaded != null)
                {
                     DataLoaded();
                }
            });

        }

        protected override void OnViewLoaded(object view)
        {
            DisplayName = GlobalResource.HsuConnectionTableTitle + " - " + m_bts.Name;
            base.OnViewLoaded(view);
        }

        public override void CanClose(System.Action<bool> callback)
        {
            if (IsBusy == true)
            {
                // If the user answers No, the method returns without invoking the callback, so the
                // close does not go ahead.
                if (MessageBoxViewModel.Show(GlobalResource.HsuConnectionTableTitle + " window currently in process." + System.Environment.NewLine + GlobalResource.genMsg_IF_CONTINUE, DisplayName,
                                             MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.No)
                {
                    return;
                }
            }
           
            base.CanClose(callback);
              
        }

        public void InitializeTable()
        {
            // Stays true until InitializeCallback clears it on an error or after building the
            // table.
            IsBusy = true;
            m_bts.GetDataRequest(BLConsts.eMPBLInterrupts.RESTRICTION_TABLE_INT, InitializeCallback);
        }

        public void CheckAll()
        {
                // Only the checkbox objects change. Nothing reaches m_connections or the device
                // until ApplyAndClose.
                foreach (var collection in m_masterCollection)
                {
                    foreach (var connection in collection.Connections)
                    {
                        connection.IsConnected = true;
                    }
                }            
        }

        public void UnCheck()
        {
            if (MessageBoxViewModel.Show(GlobalResource.HsuConnectionTableWarning + System.Environment.NewLine + GlobalResource.genMsg_IF_CONTINUE, DisplayName,
                                     MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.No)
            {
                return;
            }

            // After confirmation, every collection except the last two is cleared, and the last
            // two are set to connected.
            for (int i = 0; i < MasterCollection.Count - 2; i++)
            {
                foreach (var connection in m_masterCollection[i].Connections)
                {
                    connection.IsConnected = false;
                }
            }
            for (int i = MasterCollection.Count - 2; i < MasterCollection.Count; i++)
            {
                foreach (var connection in m_masterCollection[i].Connections)
                {
                    connection.IsConnected = true;
                }
            }      
        }
        

        public ICommand CancelCommand
        {
            get { return ActionCommand.Do(Close); }
        }

        private void Close()
        {
            TryClose();
        }

        private bool _isBusy;

        private void InitializeCallback(AsyncResponceEventArgs<IUIResponse> e)
        {
            if (e == null || e.Error != null)
            {
                Trace.WriteLine("ERROR: Callback returned with an Error.\n");

                IsBusy = false;
                return;
            }
            // A response that is not a list of rows shows an error and closes the screen without
            // building the table.
            if (!(e.Responce.DataObject is IList<IPortConnections>))
            {
                MessageBoxViewModel.Show(GlobalResource.HsuConnectionTableError,
                                  DisplayName, MessageBoxButton.OK);
                TryClose();
                return;
            }

            m_connections = e.Responce.DataObject as IList<IPortConnections>;

            if (m_connections.Count > 0)
            {
                foreach (var x in m_connections)
                {
                    m_masterCollection.Add(new ConnectionCollection(x.Name, x.ReadOnlyConnection) { Connections = new List<Connection>() });
                }

                // For pair i < j the flag is placed in collection j. With three rows, collection 1
                // gets the flag for (0,1), and collection 2 gets (0,2) and then (1,2).
                for (int i = 0; i < m_connections.Count; ++i)
                {
                    for (int j = i + 1; j < m_connections.Count; ++j)
                    {
                        m_masterCollection[j].Connections.Add(new Connection(m_connections[i].Connections[j]));
                    }
                }

                // The last checkbox of the last collection is marked blocked. The last two
                // collections get their own tooltips.
                m_masterCollection[m_masterCollection.Count - 1].Connections[m_masterCollection[m_masterCollection.Count - 1].Connections.Count - 1].IsBlocked = true;
                m_masterCollection[m_masterCollection.Count - 1].Tooltip = GlobalResource.HsuConnectionTableTooltipUser;
                m_masterCollection[m_masterCollection.Count - 2].Tooltip = GlobalResource.HsuConnectionTableTooltipManagement;
            }

            IsBusy = false;


            if (DataLoaded != null)
            {
                DataLoaded();
            }
        }

        /// <summary>
        /// When the user clicks the ok button, updates the m_connections list to reflect checked connections.
        /// </summary>
        public ICommand OKCommand
        {
            get { return ActionCommand.Do(ApplyAndClose); }
        }

        /// <summary>
        /// Pushes edited checkboxes into the rows and sends only the rows that changed.
        /// </summary>
        public void ApplyAndClose()
        {
            if (m_connections.Count == 0)
            {
                TryClose();
            }

            // Starts with every row index. Rows that change are removed from the list, so it ends
            // up holding the rows to drop.
            List<int> targetedIndexes = m_connections.Select((pConnections, i) => i).ToList();

            for (int i = 0; i < m_masterCollection.Count; i++)
            {
                for (int j = 0; j < m_masterCollection[i].Connections.Count; j++)
                {
                    // Collection i's entry j is compared with the flag at [i][j]. Both directions
                    // are then written, so the matrix stays symmetric.
                    if (m_masterCollection[i].Connections[j].IsConnected != m_connections[i].Connections[j])
                    {
                        m_connections[i].Connections[j] = m_masterCollection[i].Connections[j].IsConnected;
                        m_connections[j].Connections[i] = m_masterCollection[i].Connections[j].IsConnected;

                        // List.Remove does nothing for an index already removed, so a row touched
                        // by several changes is handled once.
                        targetedIndexes.Remove(i);
                        targetedIndexes.Remove(j);
                    }
                }
            }

            // Removing from the highest index down keeps the lower indexes valid. With three rows
            // and a change to the pair (2,0), targetedIndexes is {1}, and rows 0 and 2 are sent.
            for (int i = targetedIndexes.Count - 1; i >= 0; --i)
            {
                m_connections.RemoveAt(targetedIndexes[i]);
            }

            if (m_connections.Count > 0)
            {
                // If snooping is in the duplication-drop mode, nothing is sent. A message is shown
                // and the screen closes.
                if (m_bts.Igmp.SnoopingEnable != BLConsts.IGMPSnoopingMode.eSnoopingDuplicationDrop)
                {
                    // Gen4 devices get the whole table as hex bytes taken from the sector's
                    // connection table. Other devices get it through the membership state
                    // attribute.
                    if (m_bts.Support.Gen4Supported)
                    {
                        m_bts.SetAttributeData(MibAttributes.HbsBridgeEntireRestrictionTable, m_connections);
                        m_bts.SetHexDataRequest(BLConsts.eMPBLInterrupts.RESTRICTION_TABLE_INT, MibAttributes.HbsBridgeEntireRestrictionTable,
                            0, m_bts.HsuConnectionTable.HsuConnectionsBytes, SetCallback);
                    }
                    else
                    {
                        m_bts.SetAttributeData(MibAttributes.MembershipState, m_connections);
                        m_bts.SetDataRequest(BLConsts.eMPBLInterrupts.RESTRICTION_TABLE_INT, SetCallback);
                    }

                 
                }
                else
                {

                    MessageBoxViewModel.Show(GlobalResource.IGMPSnoopingIsEnabledError, "IGMP Message",
                     MessageBoxButton.OKCancel);
                    TryClose();
                }
            }
            else
            {
                TryClose();
            }
        }

        /// <summary>
        /// Whether the set succeeded or failed, the screen closes, and a failure first shows a
        /// message.
        /// </summary>
        private void SetCallback(AsyncResponceEventArgs<IUIResponse> e)
        {
            if (e == null || e.Error != null)
            {
                Trace.WriteLine("ERROR: Callback returned with an Error.\n");
                MessageBoxViewModel.Show(GlobalResource.SetCouldNotBePerformedMsg,
                    DisplayName, MessageBoxButton.OK);
            }

            TryClose();
        }
        
        public string HelpID
        {
            // The help identifier is the full type name of the view model.
            get { return GetType().ToString(); }
        }

        public bool IsBusy
        {
            get { return _isBusy; }
            private set
            {
                _isBusy = value;
                NotifyOfPropertyChange(() => IsBusy);
            }
        }
    }
    /// <summary>
    /// One checkbox in the table. Setting IsConnected raises a change notification so the view
    /// updates.
    /// </summary>
    internal class Connection : PropertyChangedBase
    {
        private bool m_isConnected;

        public Connection(bool isConnected)
        {
            m_isConnected = isConnected;
        }
        /// <summary>
        /// Set only in InitializeCallback, and only on the last checkbox of the last collection.
        /// </summary>
        public bool IsBlocked { get; set; }
        public bool IsConnected
        {
            get { return m_isConnected; }
            set
            {
                m_isConnected = value;
                NotifyOfPropertyChange(() => IsConnected);
            }
        }
    }
    /// <summary>
    /// One row of checkboxes as shown in the view. It has a name, a tooltip and the Connection list
    /// built by InitializeCallback.
    /// </summary>
    internal class ConnectionCollection : PropertyChangedBase
    {
        public ConnectionCollection(string name, int readOnlyConnection)
        {
            Name = name;
            m_readOnlyConnection = readOnlyConnection;
        }

        private readonly int m_readOnlyConnection;

        public string Name { get; set; }
        private string m_tooltip;
        public string Tooltip
        {
            get { return m_tooltip; }
            set
            {
                m_tooltip = value;
                NotifyOfPropertyChange(() => Tooltip);
            }
        }
        private List<Connection> m_connections;
        public List<Connection> Connections
        {
            get { return m_connections; }
            // InitializeCallback assigns an empty list before adding to it, so a collection built
            // there never has a null list.
            set { m_connections = value; }
        }
    }
}
