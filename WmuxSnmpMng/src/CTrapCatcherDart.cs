/*
 * Listens for SNMP traps and notifications through a Dart.Snmp Manager bound to a given port on
 * all local addresses. Each message the manager receives is passed on through Marshal to the
 * Message handler. There, trap and notification messages go to the base class's TrapTreatment and
 * NotificationTreatment, and other message kinds are ignored. StopServer closes the manager, so a
 * later StartServer creates a fresh one. GetInstance hands out a single shared instance.
 */
using System;
using System.Linq;
using Dart.Snmp;
using WmuxCommonCS;
using System.Threading;
using System.Net;
using IPEndPoint = System.Net.IPEndPoint;
using System.Net.Sockets;
using System.Windows;
using System.Windows.Forms;

using System.Runtime.InteropServices;
using System.Security.Cryptography;

namespace WmuxSnmpMng
{
    public class CTrapCatcherDart : CTrapCatcher, IDisposable
    {
        /// <summary>
        /// Acts only when a manager exists, so a second call does nothing.
        /// </summary>
        public override void StopServer()
        {
            try
            {
                if (m_DartManager != null)
                {
                    m_DartManager.Close();
                    m_DartManager = null;
                    m_isStarted = false;
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// Any exception during setup is logged and reported as false, and m_isStarted is left
        /// unchanged.
        /// </summary>
        public override bool StartServer(int port)
        {
            try
            {
                m_DartManager = new Manager();
                IPEndPoint localEndPoint = new IPEndPoint(IPAddress.Any, port); //receiving port
                if (this.m_DartManager == null)
                {
                    ErrorLogger.addToLog("Function Init - CTrapCatcher", "Problems Registering ");
                }


                this.m_DartManager.Message += new EventHandler<MessageEventArgs>(m_DartManager_Message);
                this.m_DartManager.Error   += new EventHandler<Dart.Snmp.ErrorEventArgs>(m_DartManager_ErrorReceived);
              
                // The handlers are attached before Start so that messages arriving right after it
                // find them in place.
                this.m_DartManager.Start(new ManagerMessageReceived(m_oManager_Trap), localEndPoint, true, null);

                this.m_isStarted = true;

                return true;
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return false;
            }
        }

        void m_DartManager_Message(object sender, MessageEventArgs e)
        {
            foreach (MessageBase msg in e.Messages)
            {
                if (msg is TrapMessage)
                {
                    TrapTreatment((TrapMessage)msg);
                }
                else if (msg is NotificationMessage)
                {
                    NotificationTreatment((NotificationMessage)msg);
                }
            }
        }

        private void m_oManager_Trap(Manager manager, MessageBase receivedMessage, object state)
        {
            // Tags the message with "trap" and passes it on through Marshal, whose Message event
            // lands in m_DartManager_Message.
            this.m_DartManager.Marshal(new MessageBase[] { receivedMessage }, "trap", state);
        }
        
        private void m_DartManager_ErrorReceived(object sender, Dart.Snmp.ErrorEventArgs e)
        {

        }

        /// <summary>
        /// Private, so instances come from GetInstance.
        /// </summary>
        private CTrapCatcherDart() { }

        void IDisposable.Dispose()
        {
            this.Dispose();            
        }

        /// <summary>
        /// m_instance is declared in CTrapCatcher, so any non-null value already stored there is
        /// returned as is, whatever its concrete type.
        /// </summary>
        public static CTrapCatcher GetInstance()
        {
            if (m_instance == null)
            {
                Mutex mut = new Mutex();
                mut.WaitOne();
                if (m_instance == null)
                {
                    m_instance = new CTrapCatcherDart();
                }
                mut.Close();
            }
            return m_instance;
        }
    }
}
