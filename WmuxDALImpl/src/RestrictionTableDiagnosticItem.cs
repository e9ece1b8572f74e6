/*
 * Builds the connection-table section for a base station. It fetches per-port connection flags
 * from the first device in DesiredCpesList, rearranges them into one row per port and writes a
 * triangular 0/1 matrix. Connection and ConnectionCollection are plain holders for that rearranged
 * form. All processing happens inside the asynchronous request callback, which always ends with
 * one SendFinishReport.
 */
using System;
using System.Collections.Generic;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    /// <summary>
    /// One cell of the matrix: whether two ports are connected.
    /// </summary>
    internal class Connection
    {
        public Connection(bool isConnected)
        {
            IsConnected = isConnected;
        }

        public bool IsConnected { get; set; }
    }

    /// <summary>
    /// One matrix row, holding a port name and its cells; the constructor does not create
    /// Connections, so callers must assign a list before adding to it.
    /// </summary>
    internal class ConnectionCollection
    {
        public ConnectionCollection(string name)
        {
            Name = name;
        }

        public string Name { get; set; }
        public List<Connection> Connections { get; set; }
    }

    internal class RestrictionTableDiagnosticItem : DiagnosticItemBase
    {
        /// <summary>
        /// Port list from the last response; it is replaced with an empty list when the response
        /// object is of another type.
        /// </summary>
        private IList<IPortConnections> m_connections;
        /// <summary>
        /// Rebuilt from scratch on every response; each row index matches the port index in
        /// m_connections.
        /// </summary>
        private readonly List<ConnectionCollection> m_masterCollection = new List<ConnectionCollection>();

        public RestrictionTableDiagnosticItem()
            : base(GlobalResource.HsuConnectionTableTitle)
        {
        }

        public override void CollectDataFromDevices(ResultCallback<bool> resultCallback)
        {
            _reportCallback = resultCallback;
            _deviceCounter = 0;
            _isCollectDataFinished = false;
            ErrorString = string.Empty;
            OperationStatus = false;

            // Assumes DesiredCpesList is non-empty; only its first entry is examined.
            var currentDevice = DiagnosticManagerBase.DesiredCpesList[0].Device;
            if (currentDevice is IBts)
            {
                CollectSiteInformation(currentDevice);
                return;
            }

            // A device that is not a base station yields a finish report with OperationStatus
            // false and no error, and nothing is written.
            SendFinishReport(_reportCallback);
        }

        private void CollectSiteInformation(IDevice device)
        {
            device.GetDataRequest(BLConsts.eMPBLInterrupts.EventModelConnectionTable, e =>
                                                                                      {
                                                                                          // The header goes into the builder before the
                                                                                          // response is checked; on timeout the method reports
                                                                                          // without calling WriteDataToFile.
                                                                                          CreateDiagnosticItemHeader();
                                                                                          if (e == null || e.Error != null)
                                                                                          {
                                                                                              // The timeout text carries no device name prefix.
                                                                                              ErrorString += " - Timeout; ";
                                                                                              SendFinishReport(_reportCallback);
                                                                                              return;
                                                                                          }

                                                                                          // receaved object parsing and converting to some way
                                                                                          if (!(e.Responce.DataObject is IList<IPortConnections>))
                                                                                              m_connections = new List<IPortConnections>();
                                                                                          else
                                                                                              m_connections = e.Responce.DataObject as IList<IPortConnections>;

                                                                                          // Cleared so rows from a previous run do not carry
                                                                                          // over; one empty row is then created per port, in
                                                                                          // the same order.
                                                                                          m_masterCollection.Clear();
                                                                                          if (m_connections.Count > 0)
                                                                                          {
                                                                                              foreach (
                                                                                                  var connectPort in m_connections)
                                                                                              {
                                                                                                  m_masterCollection
                                                                                                      .Add(new ConnectionCollection(
                                                                                                          connectPort.Name)
                                                                                                      {
                                                                                                          Connections = new List<Connection>()
                                                                                                      });
                                                                                              }
                                                                                              // Only pairs with i < j are visited, and flag
                                                                                              // connections[i].Connections[j] goes into row j, so
                                                                                              // row j holds the flags against ports 0 through j-1.
                                                                                              // With ports A, B and C, row A is empty, row B has
                                                                                              // A-B, and row C has A-C then B-C: a
                                                                                              // lower-triangular matrix without the diagonal.
                                                                                              for (var i = 0
                                                                                                  ; i < m_connections.Count
                                                                                                  ; i++)
                                                                                              {
                                                                                                  for (var j = i + 1
                                                                                                      ; j < m_connections.Count
                                                                                                      ; j++)
                                                                                                  {
                                                                                                      // Each port's Connections list needs at least as
                                                                                                      // many entries as there are ports, since j reaches
                                                                                                      // the last port index.
                                                                                                      m_masterCollection[j
                                                                                                          ].Connections
                                                                                                          .Add(
                                                                                                              new Connection(
                                                                                                                  m_connections




                                                                                                                      [i
                                                                                                                          ].Connections




                                                                                                                      [j]));
                                                                                                  }
                                                                                              }
                                                                                          }

                                                                                          AnalizeReceavedData();
                                                                                          // OperationStatus reflects only whether the file
                                                                                          // write succeeded.
                                                                                          OperationStatus = WriteDataToFile();
                                                                                          SendFinishReport(_reportCallback);
                                                                                          return;
                                                                                      });
        }

        private void AnalizeReceavedData()
        {
            // Each row is the port name, then one 0 or 1 per cell, each followed by the delimiter,
            // then a line break. For row C above, with A-C connected and B-C not, that is C, 1 and
            // 0, each followed by a tab.
            foreach (var item in m_masterCollection)
            {
                m_mainStringBuilder.Append(item.Name).Append(m_delimeter);
                item.Connections.ForEach(a =>
                                         m_mainStringBuilder.Append(a.IsConnected ? "1" : "0").Append(m_delimeter));
                m_mainStringBuilder.Append(Environment.NewLine);
            }
            // A final line lists the port names as column labels, each preceded by the delimiter
            // so the first label sits over the first flag column; this line has no trailing line
            // break.
            m_masterCollection.ForEach(a => m_mainStringBuilder.Append(m_delimeter).Append(a.Name));
        }
    }
}
