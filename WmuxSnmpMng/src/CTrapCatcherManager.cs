/*
 * Fronts one trap catcher at a time, either the service-based or the Dart-based singleton, and
 * re-raises its RecievedTrap events to its own subscribers. The Open methods clear the current
 * catcher and switch m_pCatcher to the chosen one. They then apply prefix and project type, start
 * it on TrapPort, and subscribe only after a successful start. The address setters and the Close
 * and Dispose methods act on whichever catcher m_pCatcher holds at that moment.
 */
using System;
using System.Drawing;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxSnmpMng
{
    public class CTrapCatcherManager : IDisposable, ITrapCatcherProvider, ICTrapCatcherManager
    {
        public struct EventData
        {
            public string sData;
            public Color lColor;
            public bool bIsLocal;
            public string sSenderIp;
        }

        private CTrapCatcher m_pCatcher;

        /// <summary>
        /// These setters write through to the current catcher; switching catchers later doesn't
        /// carry the values across.
        /// </summary>
        public string Local
        {
            set
            {
                this.m_pCatcher.Local = value;
            }
        }

        public string Remote
        {
            set
            {
                this.m_pCatcher.Remote = value;
            }
        }

        public string LocalIP
        {
            set
            {
                this.m_pCatcher.LocalIP = value;
            }
        }

        public string RemoteIP
        {
            set
            {
                this.m_pCatcher.RemoteIP = value;
            }
        }

        public int Counter { get; set; }

        public int TrapPort { get; private set; }

        public event RecievedTrapEventHandler RecievedTrap;



        /// <summary>
        /// Ctor:
        /// </summary>
        public CTrapCatcherManager()
        {
            m_pCatcher = CTrapCatcherFromTrapService.GetInstance();
            // 162 is the standard SNMP trap port; the other constructor overrides it.
            this.TrapPort = 162;
        }

        public CTrapCatcherManager(int trapPort)
            : this()
        {
            this.TrapPort = trapPort;
        }

        public bool OpenSNMPServiceCatcher(string localAddress, GlobalConsts.eProjectType projectType, string prefix)
        {


            try
            {
                if (this.m_pCatcher != null)
                {
                    // Removing the handler before the later add keeps it from being attached twice
                    // when the same singleton is reopened, which would deliver each trap twice.
                    this.m_pCatcher.RecievedTrap -= new RecievedTrapEventHandler(this.TrapCatcherOnTrapRecieved);
                    m_pCatcher.ClearTrapCatcher();
                }
                if ((this.m_pCatcher = CTrapCatcherFromTrapService.GetInstance()) == null)
                {
                    return false;
                }

                m_pCatcher.Prefix = prefix;
                this.m_pCatcher.ProjectType = projectType;

                // After a failed start, m_pCatcher already points at the new catcher, but no
                // handler is attached.
                if (this.m_pCatcher.StartServer(TrapPort) == false)
                {
                    return false;
                }

                this.m_pCatcher.RecievedTrap += new RecievedTrapEventHandler(this.TrapCatcherOnTrapRecieved);

                return true;
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return false;
            }

        }

        public bool OpenDartSNMPCatcher(string localAddress, GlobalConsts.eProjectType projectType, string prefix)
        {


            try
            {
                // Throws if m_pCatcher is null; the exception is logged and false is returned.
                m_pCatcher.ClearTrapCatcher();
                if ((this.m_pCatcher = CTrapCatcherDart.GetInstance()) == null)
                {
                    return false;
                }

                m_pCatcher.Prefix = prefix;
                this.m_pCatcher.ProjectType = projectType;

                bool trapserverStarted = false;

                trapserverStarted = this.m_pCatcher.StartServer(TrapPort);
                if (trapserverStarted)
                {
                    this.m_pCatcher.RecievedTrap += new RecievedTrapEventHandler(this.TrapCatcherOnTrapRecieved);
                }
                return trapserverStarted;
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return false;
            }

        }

        public void CloseSNMPCatcher()
        {
            try
            {
                // m_pCatcher stays assigned, so the catcher can be reopened.
                this.m_pCatcher.RecievedTrap -= new RecievedTrapEventHandler(this.TrapCatcherOnTrapRecieved);
                m_pCatcher.ClearTrapCatcher();
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        public void Dispose()
        {
            m_pCatcher.ClearTrapCatcher();
        }

        /// <summary>
        /// Passes the four values through unchanged; with no subscribers the trap is dropped.
        /// </summary>
        protected void TrapCatcherOnTrapRecieved(string sData, GlobalConsts.eTrapType severity, string location, string senderIp)
        {
            if (RecievedTrap != null)
            {
                RecievedTrap(sData, severity, location, senderIp);
            }
        }

        #region IDisposable Members

        void IDisposable.Dispose()
        {
            this.Dispose();
        }

        #endregion


        #region ITrapCatcherProvider Members


        /// <summary>
        /// Switches m_pCatcher and sets only its prefix; the previous catcher is not cleared, and
        /// the new one is neither started nor subscribed to.
        /// </summary>
        public ITrapCatcher GetInstanceTrapCatcherService(string prefix)
        {
            this.m_pCatcher = CTrapCatcherFromTrapService.GetInstance();

            if (m_pCatcher == null)
            {
                return null;
            }

            m_pCatcher.Prefix = prefix;
            return this.m_pCatcher;
        }

        public ITrapCatcher GetInstanceTrapCatcherDart(string prefix)
        {
            // Unlike the service variant, this clears the current catcher first; a null m_pCatcher
            // throws here.
            m_pCatcher.ClearTrapCatcher();

            this.m_pCatcher = CTrapCatcherDart.GetInstance();
            if (m_pCatcher == null)
            {
                return null;
            }

            m_pCatcher.Prefix = prefix;
            return this.m_pCatcher;
        }

        #endregion

    }
}
