using System.ComponentModel;
using System.Diagnostics;
using Dart.Snmp;
using Thrift.Server;
namespace NMSTrapService
{
    partial class NMSTrapService
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private IContainer components = null;

        private const int AgentLocalPort = 9034;

        private int DEST_PORT = -1;
        

        private static EventLog _eventLog;

        private static bool _isDebug = false;

        private Manager _snmpMgrV4;
        private Manager _snmpMgrV6;

        private Agent _agent;

        private TServer _server;

        private const int Version = 5; // version of SnmpTrapProxy
        private const int REntId = 4458; // EnterpriseId attached to this package
        private const int LEntId = 29612; // EnterpriseId attached to this package
       
        #region Component Designer generated code

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.ServiceName = "NMSTrapService";
        }

        #endregion
    }
}
