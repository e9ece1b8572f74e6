// Stand-in for Thrift.Server.TServer and TSimpleServer of the old synchronous Apache Thrift C#
// library: one connection at a time, binary protocol, Serve blocks until Stop.
using System;
using System.Diagnostics;
using System.IO;
using Thrift.Protocol;
using Thrift.Transport;

namespace Thrift.Server
{
    public abstract class TServer
    {
        protected readonly TProcessor processor;
        protected readonly TServerTransport serverTransport;

        protected TServer(TProcessor processor, TServerTransport serverTransport)
        {
            this.processor = processor;
            this.serverTransport = serverTransport;
        }

        public abstract void Serve();
        public abstract void Stop();
    }

    public class TSimpleServer : TServer
    {
        private volatile bool _stop;

        public TSimpleServer(TProcessor processor, TServerTransport serverTransport)
            : base(processor, serverTransport)
        {
        }

        /// <summary>
        /// Accepts clients one after another and runs their calls until they hang up. A port that
        /// cannot be bound throws (TTransportException), so the callers' catch blocks log it.
        /// </summary>
        public override void Serve()
        {
            _stop = false;
            serverTransport.Listen();
            while (!_stop)
            {
                TTransport client;
                try
                {
                    client = serverTransport.Accept();
                }
                catch (TTransportException)
                {
                    if (_stop) break;
                    throw;
                }
                try
                {
                    var iprot = new TBinaryProtocol(client);
                    var oprot = new TBinaryProtocol(client);
                    while (!_stop && processor.Process(iprot, oprot))
                    {
                    }
                }
                catch (TTransportException)
                {
                    // The client hung up.
                }
                catch (IOException)
                {
                    // Timed out or reset.
                }
                catch (Exception ex)
                {
                    Trace.WriteLine("TSimpleServer: " + ex);
                }
                finally
                {
                    client.Close();
                }
            }
        }

        public override void Stop()
        {
            _stop = true;
            serverTransport.Close();
        }
    }
}
